' Handles the calculator form's mode icons, memory slots, category switching, the tip screen's
' buttons and the sign toggle. The angle, decimal, bit and memory icons each cycle a small integer
' state field and show the matching ImageList2 image at a fixed offset from it. In base-conversion
' mode (Category 13) the base and bit icons also re-convert every stored memory string through the
' shared objBase before the current slot is shown again. Set_Display dispatches on Category to a
' setup routine that builds twelve function buttons and lays out the form, or hands off to
' FuncClass and hides this form.
Imports System.Runtime.InteropServices.Marshal
Imports System.ComponentModel
Imports System.Drawing.FontStyle
Imports System.Windows.Forms.DataGrid
Imports System.Math
Imports System.XML
Imports Microsoft.VisualBasic.ControlChars
Imports C1.CF.C1FlexGrid
Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region

#Region " Declare Variables "

#End Region

    ''' <summary>
    ''' Moves the caret one character left, but only when it is not already at the start; Show_Tip
    ''' then refreshes the tip for the new caret position.
    ''' </summary>
    Private Sub Pic_Left_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Left.Click
        Try
            If txtVal.SelectionStart > 0 Then
                txtVal.Select(txtVal.SelectionStart - 1, 0)
                Show_Tip()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Pic_Right_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Right.Click

        Try
            ' Unlike the left move, this has no upper-bound check; the empty Catch discards any
            ' exception the call raises.
            txtVal.Select(txtVal.SelectionStart + 1, 0)
            Show_Tip()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The same icon means two things: in base-conversion mode it steps the number base, and in
    ''' every other category it steps the angle unit.
    ''' </summary>
    Private Sub Pic_Angle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Angle.Click
        sound_play()
        If Category = 13 Then
            Dim bl As Boolean
            Dim x As Integer
            ' The on-screen text is saved into its slot first, so the loop converts it along with
            ' the other slots and it can be reloaded afterwards.
            arr_BConv(curr_mem) = txtVal.Text
            For x = 0 To arr_BConv.GetUpperBound(0)
                If Not arr_BConv(x) Is Nothing Then
                    ' Each non-empty slot is parsed into objBase. Empty or Nothing slots are
                    ' skipped and keep their value.
                    If CType(arr_BConv(x), String).Length > 0 Then objBase.parse_string(CType(arr_BConv(x), String))
                End If
                ' bl allows tbase to advance only once, in the first iteration. That happens after
                ' slot 0 is parsed and before any conversion, so every later slot is parsed after
                ' the change.
                If bl = False Then
                    ' tbase cycles 0→1→2→3→0. A value outside 0..3 is left unchanged.
                    If tbase = 0 Then
                        tbase = 1
                    ElseIf tbase = 1 Then
                        tbase = 2
                    ElseIf tbase = 2 Then
                        tbase = 3
                    ElseIf tbase = 3 Then
                        tbase = 0
                    End If
                    bl = True
                End If
                If Not arr_BConv(x) Is Nothing Then
                    ' The text from _Convert_Base1 replaces the stored string for that slot.
                    If CType(arr_BConv(x), String).Length > 0 Then arr_BConv(x) = objBase._Convert_Base1()
                End If
            Next
            txtVal.Text = arr_BConv(curr_mem)
            txtVal.Select(txtVal.Text.Length, 0)
            txtVal.Focus()
            ' Images 9–12 stand for the four base states; for example, tbase 2 shows image 11.
            Pic_Angle.Image = ImageList2.Images(tbase + 9)
        Else
            ' Angle_Type cycles 0→1→2→0 and is shown by images 5–7.
            If Angle_Type = 0 Then
                Angle_Type = 1
            ElseIf Angle_Type = 1 Then
                Angle_Type = 2
            ElseIf Angle_Type = 2 Then
                Angle_Type = 0
            End If
            Pic_Angle.Image = ImageList2.Images(Angle_Type + 5)
        End If

    End Sub
    Private Sub Pic_Dec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Dec.Click
        sound_play()
        ' Dec_Type cycles 0→1→2→0. Images 2–4 show it; for example, stepping from 2 gives 0 and
        ' image 2.
        If Dec_Type = 0 Then
            Dec_Type = 1
        ElseIf Dec_Type = 1 Then
            Dec_Type = 2
        ElseIf Dec_Type = 2 Then
            Dec_Type = 0
        End If
        Pic_Dec.Image = ImageList2.Images(Dec_Type + 2)
    End Sub
    ''' <summary>
    ''' Works like the base loop above, but cycles tbit through 0..2 and re-emits each slot with
    ''' _Convert_SameBase. Category is not checked here; Set_Display shows this icon only in
    ''' base-conversion mode.
    ''' </summary>
    Private Sub Pic_Bit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Bit.Click
        sound_play()
        Dim bl As Boolean
        Dim x As Integer
        arr_BConv(curr_mem) = txtVal.Text

        For x = 0 To arr_BConv.GetUpperBound(0)
            If Not arr_BConv(x) Is Nothing Then
                If CType(arr_BConv(x), String).Length > 0 Then objBase.parse_string(CType(arr_BConv(x), String))
            End If
            If bl = False Then
                If tbit = 0 Then
                    tbit = 1
                ElseIf tbit = 1 Then
                    tbit = 2
                ElseIf tbit = 2 Then
                    tbit = 0
                End If
                bl = True
            End If
            If Not arr_BConv(x) Is Nothing Then
                If CType(arr_BConv(x), String).Length > 0 Then arr_BConv(x) = objBase._Convert_SameBase()
            End If
        Next
        txtVal.Text = arr_BConv(curr_mem)
        txtVal.Select(txtVal.Text.Length, 0)
        txtVal.Focus()
        ' Images 13–15 stand for tbit 0..2.
        Pic_Bit.Image = ImageList2.Images(tbit + 13)

    End Sub
#Region "Memory"

    ''' <summary>
    ''' Each category has memory slots 0..4. The current text is saved into that category's array,
    ''' curr_mem advances and wraps, and the new slot is loaded into the box. For categories not
    ''' listed, nothing is saved or loaded, but curr_mem and the icon still advance.
    ''' </summary>
    Private Sub Pic_Mem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Mem.Click
        sound_play()
        Pic_TipTxt.Visible = False
        str_Tip = ""
        ' Both branches save the text the same way and differ only in how curr_mem moves. For
        ' example, 3 becomes 4, and 4 (or anything higher) becomes 0.
        If curr_mem >= 4 Then
            Select Case Category
                Case 1, 2, 3
                    arr_Math(curr_mem) = txtVal.Text
                Case 5
                    arr_Stats(curr_mem) = txtVal.Text
                Case 13
                    arr_BConv(curr_mem) = txtVal.Text
                Case 11
                    arr_Matrix(curr_mem) = txtVal.Text
                Case 4
                    arr_Fin(curr_mem) = txtVal.Text
            End Select
            curr_mem = 0
        Else
            Select Case Category
                Case 1, 2, 3
                    arr_Math(curr_mem) = txtVal.Text
                Case 5
                    arr_Stats(curr_mem) = txtVal.Text
                Case 13
                    arr_BConv(curr_mem) = txtVal.Text
                Case 11
                    arr_Matrix(curr_mem) = txtVal.Text

                Case 4
                    arr_Fin(curr_mem) = txtVal.Text
            End Select
            curr_mem += 1
        End If

        ' Images 16–20 show slots 0..4, so slot 2 shows image 18.
        Pic_Mem.Image = ImageList2.Images(16 + curr_mem)

        ' The slot index is shared by all categories, so the slot loaded here uses the same
        ' curr_mem number in whichever array matches the active category.
        Select Case Category
            Case 1, 2, 3
                txtVal.Text = arr_Math(curr_mem)
            Case 5
                txtVal.Text = arr_Stats(curr_mem)
            Case 13
                txtVal.Text = arr_BConv(curr_mem)

            Case 11
                txtVal.Text = arr_Matrix(curr_mem)
            Case 4
                txtVal.Text = arr_Fin(curr_mem)
        End Select
        ' txt_focus returns input focus after the icon click.
        txt_focus()
    End Sub
#End Region

    Public Sub Set_Display()
        ' Both mode icons are hidden first, so only the categories that turn them back on (2, 3,
        ' 13) display them.
        Pic_Angle.Visible = False
        Pic_Bit.Visible = False
        ' Tipbtn exists only after Create_Tip. Before that, indexing it throws, and the empty
        ' Catch skips only the last two hide calls.
        Try
            Pic_TipTxt.Visible = False
            str_Tip = ""
            lbl_Answer.Text = ""
            Pic_TipTxt.Visible = False
            Tipbtn(1).Visible = False
            Tipbtn(2).Visible = False

        Catch ex As Exception
        End Try
        ' Categories 8, 9, 10 and 12 hand off to FuncClass and hide this form. Categories 6 and 7
        ' hide the function buttons before their own setup.
        Select Case Category
            Case 1
                mnu_Math_Click()
            Case 2
                mnu_Trig_Click()
            Case 3
                mnu_Hyp_Click()
            Case 4
                mnu_Finance_Click()
            Case 5
                mnu_Statistics_Click()
            Case 6
                Hide_FunctionButton()
                mnu_Tip_Click()
            Case 7
                Hide_FunctionButton()
                mnu_UnitConverter_Click()
            Case 8
                FuncClass.mnu_Currency_Click()
                Me.Hide()
            Case 9
                FuncClass.mnu_Solver_Click()
                Me.Hide()
            Case 10
                FuncClass.mnu_DateTime_Click()
                Me.Hide()
            Case 11
                mnu_Matrix()
            Case 12
                FuncClass.mnu_Graph_Click()
                Me.Hide()

            Case 13
                mnu_BaseConv_Click()
        End Select

        ' Once the new category's layout is in place, its data is loaded one time. lst_Category
        ' records which category that was, and clearing the flag stops later calls from reloading.
        If bool_EqSolve Then
            Load_Data_byCategory()
            lst_Category = Category
            bool_EqSolve = False

        End If

    End Sub
    ''' <summary>
    ''' Each of these routines passes its twelve button tokens to the button builder. Only the
    ''' second argument (1, 82, 163, 244, 325, 723) differs between categories. Device_Type 1
    ''' chooses portrait or landscape from bool_Ptrt, 2 always uses portrait, and any other value
    ''' builds no buttons but still repositions the layout.
    ''' </summary>
    Private Sub mnu_Math_Click()
        Dim arrstr() As String = {"sqrt(", "recip(", "^", "sqr(", "!", "cube(", "exp(", "log(", "log10(", "log2(", "croot(", "%"}
        Try
            Category = 1
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 1, 38, 26, 4, 43, arrstr)
                    Else
                        LandScape_Function_Button(2, 1, 38, 26, 240, 49, arrstr)
                    End If
                Case 2
                    Potrait_Function_Button(2, 1, 38, 26, 4, 43, arrstr)
            End Select
            Set_Location1()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Trigonometry also shows the angle icon with the current Angle_Type image, so the active unit
    ''' is visible.
    ''' </summary>
    Private Sub mnu_Trig_Click()
        Dim arrstr() As String = {"sin(", "cos(", "tan(", "cot(", "sec(", "csc(", "asin(", "acos(", "atan(", "acot(", "asec(", "acsc("}
        Try
            Category = 2
            Pic_Angle.Visible = True
            Pic_Angle.Image = ImageList2.Images(Angle_Type + 5)
            Pic_Angle.Refresh()
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 82, 38, 26, 4, 43, arrstr)
                    Else
                        LandScape_Function_Button(2, 82, 38, 26, 240, 49, arrstr)
                    End If
                Case 2
                    Potrait_Function_Button(2, 82, 38, 26, 4, 43, arrstr)
            End Select
            Set_Location1()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same as trigonometry, including the angle icon, but with the hyperbolic tokens and offset
    ''' 163.
    ''' </summary>
    Private Sub mnu_Hyp_Click()
        Dim arrstr() As String = {"sinh(", "cosh(", "tanh(", "coth(", "sech(", "csch(", "asinh(", "acosh(", "atanh(", "acoth(", "asech(", "acsch("}
        Try
            Category = 3
            Pic_Angle.Visible = True
            Pic_Angle.Image = ImageList2.Images(Angle_Type + 5)
            Pic_Angle.Refresh()
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 163, 38, 26, 4, 43, arrstr)
                    Else
                        LandScape_Function_Button(2, 163, 38, 26, 240, 49, arrstr)
                    End If
                Case 2
                    Potrait_Function_Button(2, 163, 38, 26, 4, 43, arrstr)
            End Select
            Set_Location1()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finance uses the shared Stats/Finance/Matrix layout instead of Set_Location1.
    ''' </summary>
    Private Sub mnu_Finance_Click()
        Dim arrstr() As String = {"NPER(", "RATE(", "PV(", "PMT(", "FV(", "PPMT(", "SYD(", "SLN(", "DDB(", "LOAN", "AMORT", "COMMA"}
        Try
            Category = 4
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 244, 38, 26, 4, 43, arrstr)
                    Else
                        LandScape_Function_Button(2, 244, 38, 26, 240, 49, arrstr)
                    End If
                Case 2
                    Potrait_Function_Button(2, 244, 38, 26, 4, 43, arrstr)
            End Select
            Set_Location_Stats_Finance_Matrix()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Create_Tip adds controls and attaches handlers, so bool_Tip lets it run only on the first
    ''' visit. Repeated visits only reposition the layout.
    ''' </summary>
    Private Sub mnu_Tip_Click()
        Category = 6
        If Not bool_Tip Then
            Create_Tip()
            bool_Tip = True
        End If
        Set_Location_Tip()
        ' If the text contains "TIP", the caret stays where it is; otherwise it moves to the end.
        If txtVal.Text.IndexOf("TIP") >= 0 Then
        Else
            txtVal.Select(txtVal.Text.Length, 0)
        End If
    End Sub

    ''' <summary>
    ''' _Shift is reset so the paired labels (such as "SD_SSD") start unshifted every time
    ''' statistics is entered.
    ''' </summary>
    Private Sub mnu_Statistics_Click()

        Try
            Dim arrstr() As String = {"SD_SSD", "MEAN_MEDIAN", "SUMX_SUMX2", "AVD_MD", "DSQ_GM", "MIN_MAX", "FACT_N", "NZ_nCr", "Z_nPr", "SHIFT", "DATA", "COMMA"}
            Category = 5
            _Shift = False
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 325, 38, 26, 4, 43, arrstr)

                    Else
                        LandScape_Function_Button(2, 325, 38, 26, 240, 49, arrstr)
                    End If
                Case 2
                    Potrait_Function_Button(2, 325, 38, 26, 4, 43, arrstr)

            End Select
            Set_Location_Stats_Finance_Matrix()
            ' The statistics numeric pad is repositioned only while its panel is showing.
            If PnlStatistics.Visible Then
                Set_Location_Stats_Matrix_NumericPad()
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' objBase is created once and reused, so base state survives category switches. Both icons are
    ''' shown with the images for the current tbase and tbit.
    ''' </summary>
    Private Sub mnu_BaseConv_Click()

        Try
            Dim arrstr() As String = {"and_nand", "or_nor", "xor_mod", "A_not", "B_lsh", "C_rsh", "D_lrt", "E_rrt", "F_cpl", "SHIFT", "BASE", "BIT"}
            Category = 13
            _Shift = False
            If objBase Is Nothing Then objBase = New clsBaseConv
            Pic_Angle.Visible = True
            Pic_Angle.Image = ImageList2.Images(tbase + 9)
            Pic_Angle.Refresh()
            Pic_Bit.Visible = True
            Pic_Bit.Image = ImageList2.Images(tbit + 13)
            Pic_Bit.Refresh()
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 723, 38, 26, 4, 43, arrstr)

                    Else
                        LandScape_Function_Button(2, 723, 38, 26, 240, 49, arrstr)
                    End If
                Case 2
                    Potrait_Function_Button(2, 723, 38, 26, 4, 43, arrstr)

            End Select
            Set_Location1()
        Catch ex As Exception
        End Try

    End Sub
#Region "Tip"
    ''' <summary>
    ''' This is the shared handler for the three Tipbtn buttons; it tells them apart by their Text.
    ''' The menu panel and its buttons are created on first need, and the menu button toggles
    ''' Panel_Menu.
    ''' </summary>
    Private Sub Tip_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            sound_play()
            If Not bool_MenuPnl Then
                Create_Panel()
            End If
            Dim btn As PictureButton
            btn = CType(sender, PictureButton)
            Select Case btn.Text
                Case "Tip_Menu"
                    If Not bool_Menu Then
                        Load_buttons()
                    End If
                    If Not Panel_Menu.Visible Then
                        Panel_Menu.Visible = True
                        Set_Location_Menu()
                        Panel_Menu.BringToFront()
                    Else
                        Panel_Menu.Visible = False
                    End If
                Case "Tip_Comma", "Tip_Comma1"
                    ' Both comma buttons insert the separator character, but only while the menu
                    ' panel is closed.
                    If Not Panel_Menu.Visible Then Set_TextValue("¸")
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' ReDim makes three elements, 0..2. Button 0 lives inside Pnl_Tip, while buttons 1 and 2 sit
    ''' directly on the form; all three share Tip_Click.
    ''' </summary>
    Public Sub Create_Tip()
        ReDim Tipbtn(2)
        Tipbtn(0) = New PictureButton
        Pnl_Tip.Controls.Add(Tipbtn(0))
        AddHandler Tipbtn(0).Click, AddressOf Tip_Click
        Tipbtn(1) = New PictureButton
        Me.Controls.Add(Tipbtn(1))
        AddHandler Tipbtn(1).Click, AddressOf Tip_Click

        Tipbtn(2) = New PictureButton
        Me.Controls.Add(Tipbtn(2))
        AddHandler Tipbtn(2).Click, AddressOf Tip_Click

        int_Height = 26
        int_Width = 73
        Dim bmp1 As Bitmap
        Dim bmp2 As Bitmap
        ' Skin 0 and skin 1 each load their own pair of sheets, one for normal and one for
        ' pressed.
        If Curr_Skin = 0 Then
            bmp1 = New Bitmap(AppPath() & "/MxCalc_Potrait.gif")
            bmp2 = New Bitmap(AppPath() & "/MxCalc_PotraitPressed.gif")
        ElseIf Curr_Skin = 1 Then
            bmp1 = New Bitmap(AppPath() & "/MxCalc_Potrait1.gif")
            bmp2 = New Bitmap(AppPath() & "/MxCalc_PotraitPressed1.gif")
        End If
        Tipbtn(0).Visible = True
        Tipbtn(0).Text = "Tip_Menu"
        Tipbtn(0).Bounds = New Rectangle(158, 14, int_Width, int_Height)
        Tipbtn(0).ForeColor = Color.Black
        ' The normal and pressed images are both taken at the same offset (164, 43), so the two
        ' states line up.
        Tipbtn(0).BackgroundImage = Copy(bmp1, 164, 43)
        Tipbtn(0).PressedImage = Copy(bmp2, 164, 43)
        ' The source sheets are disposed after the Copy calls, and the sheets are then reloaded
        ' for the comma buttons.
        If Not bmp1 Is Nothing Then bmp1.Dispose()
        If Not bmp2 Is Nothing Then bmp2.Dispose()


        ' Here any non-zero skin takes the second set.
        If Curr_Skin = 0 Then
            bmp1 = New Bitmap(AppPath() & "/Function.gif")
            bmp2 = New Bitmap(AppPath() & "/FunctionPressed.gif")
        Else
            bmp1 = New Bitmap(AppPath() & "/Function1.gif")
            bmp2 = New Bitmap(AppPath() & "/FunctionPressed1.gif")
        End If

        int_Height = 26
        int_Width = 45
        ' Both comma buttons start hidden and Set_Display hides them again. They differ in height
        ' (26 vs 19) and in their sheet offsets (313 vs 293).
        Tipbtn(1).Visible = False
        Tipbtn(1).Text = "Tip_Comma"
        Tipbtn(1).Bounds = New Rectangle(51, 125, int_Width, int_Height)
        Tipbtn(1).ForeColor = Color.Black
        Tipbtn(1).BackgroundImage = Copy(bmp1, 162, 313)
        Tipbtn(1).PressedImage = Copy(bmp2, 162, 313)

        int_Height = 19
        int_Width = 45
        Tipbtn(2).Visible = False
        Tipbtn(2).Text = "Tip_Comma1"
        Tipbtn(2).Bounds = New Rectangle(51, 124, int_Width, int_Height)
        Tipbtn(2).ForeColor = Color.Black
        Tipbtn(2).BackgroundImage = Copy(bmp1, 162, 293)
        Tipbtn(2).PressedImage = Copy(bmp2, 162, 293)
        bmp1.Dispose()
        bmp2.Dispose()

        ' The tip panel's background colour follows the skin.
        If Curr_Skin = 0 Then
            Pnl_Tip.BackColor = Color.FromArgb(82, 118, 135)
        ElseIf Curr_Skin = 1 Then
            Pnl_Tip.BackColor = Color.FromArgb(128, 128, 128)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Hides the tip text if it is showing. Otherwise it shows the tip only when both the input and
    ''' str_Tip are non-empty.
    ''' </summary>
    Private Sub Pic_Tip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Tip.Click
        If Pic_TipTxt.Visible Then
            Pic_TipTxt.Visible = False
        ElseIf Not txtVal.Text = "" And Not str_Tip = "" Then
            Show_Tip()
        End If

    End Sub
    Private Sub Pic_TipTxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_TipTxt.Click
        Pic_TipTxt.Visible = False
    End Sub

    ''' <summary>
    ''' With non-empty input, this hides the tip, opens the answer panel and evaluates through
    ''' EqualTo_Click; empty input does nothing.
    ''' </summary>
    Private Sub Pic_Info_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Info.Click
        Try
            sound_play()
            If Not txtVal.Text = "" Then
                Pic_TipTxt.Visible = False
                Pnl_Ans.Visible = True
                EqualTo_Click()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' In the unit converter (Category 7), this toggles a leading minus on whichever of the From/To
    ''' boxes is focused and non-empty. If neither is focused, nothing changes.
    ''' </summary>
    Public Sub Change_Sign()
        If Category = 7 Then
            If txt_From.Focused And Not txt_From.Text = "" Then
                If txt_From.Text.Substring(0, 1) = "-" Then
                    txt_From.Text = txt_From.Text.Substring(1)
                    txt_From.Select(txt_From.Text.Length, 0)
                Else
                    txt_From.Text = "-" & txt_From.Text
                    txt_From.Select(txt_From.Text.Length, 0)
                End If
            ElseIf txt_To.Focused And Not txt_To.Text = "" Then
                If txt_To.Text.Substring(0, 1) = "-" Then
                    txt_To.Text = txt_To.Text.Substring(1)
                    txt_To.Select(txt_To.Text.Length, 0)
                Else
                    txt_To.Text = "-" & txt_To.Text
                    txt_To.Select(txt_To.Text.Length, 0)
                End If
            End If
        Else
            ' With a selection, "+" and "-" swap, and any other selection is replaced by "-".
            If txtVal.SelectedText.Length > 0 Then
                If txtVal.SelectedText = "+" Then
                    txtVal.SelectedText = "-"
                ElseIf txtVal.SelectedText = "-" Then
                    txtVal.SelectedText = "+"
                Else
                    txtVal.SelectedText = "-"
                End If
            Else
                ' With no selection, the character before the caret is checked first, then the
                ' character at the caret. start is declared Object, so the arithmetic on it is
                ' late-bound.
                Dim start As Object = txtVal.SelectionStart
                ' At position 0 nothing is selected, so SelectedText is empty and the code falls
                ' through to Case Else.
                If start > 0 Then
                    txtVal.Select(start - 1, 1)
                End If
                Dim str As String = txtVal.SelectedText
                Select Case str
                    Case "+"
                        txtVal.SelectedText = "-"
                    Case "-"
                        txtVal.SelectedText = "+"
                    Case Else
                        ' For example, "5+3" with the caret at 2 finds "+" before it and gives
                        ' "5-3". With "12" and the caret at 2, neither check matches, so "-" is
                        ' inserted, giving "12-".
                        txtVal.Select(start, 1)
                        str = txtVal.SelectedText
                        Select Case str
                            Case "+"
                                txtVal.SelectedText = "-"
                            Case "-"
                                ' A "-" at position 0 is removed instead of being turned into "+",
                                ' so "-7" with the caret at 0 becomes "7".
                                If start = 0 Then
                                    txtVal.SelectedText = ""
                                Else
                                    txtVal.SelectedText = "+"
                                End If
                            Case Else
                                txtVal.Select(start, 0)
                                txtVal.SelectedText = "-"
                        End Select
                End Select
            End If


        End If
    End Sub


End Class
