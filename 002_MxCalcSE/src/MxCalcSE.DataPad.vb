' Runs the statistics data pad and the matrix screens of the calculator form, which share one
' panel of 22 picture buttons. Create_Satistics_Matrix builds those buttons and sends every click
' to Stats_Click, which picks an action by the button's Text. Digit, separator and sign keys go to
' Key_BoardClick, which edits TextBox1 while PanelInput is shown and otherwise edits txt_flexEdit
' for the mode in Category (5 statistics, 11 matrix). The statistics rows live in arrlst, sized by
' Val_N, and Last_N must hold the old count before Populate_Grid runs, because new rows are
' numbered from it. Create_Satistics_Matrix must run before any code that touches Statsbtn.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports C1.Win.C1FlexGrid
Imports Nini.Config
Imports System.Runtime.InteropServices
Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resizes arrlst to Val_N rows, then rebinds the grid. Shrinking removes from the end: Count 8
    ''' with Val_N 5 removes indices 7, 6 and 5. Growing adds zero-valued rows numbered Last_N to
    ''' Val_N-1: Last_N 3 with Val_N 5 adds rows 3 and 4. Growing assumes arrlst already holds
    ''' exactly Last_N rows.
    ''' </summary>
    Public Sub Populate_Grid()
        Try
            If arrlst.Count > Val_N Then
                For i As Integer = arrlst.Count - 1 To Val_N Step -1
                    arrlst.RemoveAt(i)
                Next
            Else
                For i As Integer = Last_N To Val_N - 1

                    arrlst.Add(New stats(i, "0"))
                Next
            End If
            ' Clearing the DataSource before setting it again makes the grid rebind, so it shows
            ' rows that were added to or removed from the same list object.
            Me.C1FlexGrid1.DataSource = Nothing
            Me.C1FlexGrid1.Refresh()
            Me.C1FlexGrid1.DataSource = arrlst
            If Val_N > 0 Then
                ' Zero width and height hide the fixed header column and row, so only data cells
                ' remain visible.
                Me.C1FlexGrid1.Cols(0).Width = 0 'hide cols and rows label
                Me.C1FlexGrid1.Rows(0).Height = 0
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' Applies what was entered in the input panel for the current mode; every branch ends by
        ' hiding PanelInput.
        Select Case Category
            Case 5
                Me.C1FlexGrid1.Enabled = True
                ' An empty box keeps the current N. Last_N is set to the old N in every branch so
                ' Populate_Grid knows where new rows start, and entries above 512 are clamped to
                ' 512.
                If Me.TextBox1.Text = "" Then
                    Last_N = Val_N
                ElseIf CInt(TextBox1.Text) > 512 Then
                    Last_N = Val_N
                    Val_N = 512
                Else
                    Last_N = Val_N
                    Val_N = CInt(TextBox1.Text)
                End If
                ' The flag is held True only while the grid rebinds.
                bool_flexStats = True
                Populate_Grid()
                bool_flexStats = False
                Apply_Style()
                Label6.Text = "N :" & CStr(Val_N)
                If Val_N > 0 Then
                    ' Row 1, column 2 is the first value cell; Key_BoardClick only edits when the
                    ' selected column is above 1. With no rows there is nothing to edit, so the
                    ' editor box is hidden.
                    Me.C1FlexGrid1.Select(1, 2)
                Else : txt_flexEdit.Visible = False
                End If

            Case 11
                ' Gtp starts at (0,0), so Offset leaves X = rows and Y = columns. CmbMatrix stores
                ' that size under the matrix name shown in cmb_Matrix.
                Dim Gtp As Point


                ' Matrix_btnClicked is set in Stats_Click: create (Matrix_2), copy (Matrix_3),
                ' resize (Matrix_4). Delete_matrix from Matrix_5 matches no case here.
                Select Case Matrix_btnClicked
                    Case Matrix_Operation.New_Matrix 'create matrix
                        Gtp.Offset(CInt(Row_UpDown.Value), CInt(Column_UpDown.Value))

                        CmbMatrix.Item(cmb_Matrix.Text) = Gtp

                        _NewMatrix()
                    Case Matrix_Operation.Resize_matrix 'resize matrix
                        Gtp.Offset(CInt(Row_UpDown.Value), CInt(Column_UpDown.Value))

                        CmbMatrix.Item(cmb_Matrix.Text) = Gtp
                        Label7.Text = "Size = " & CStr(Row_UpDown.Value) & "x" & CStr(Column_UpDown.Value)

                        _ResizeMatrix()

                    Case Matrix_Operation.Copy_Matrix 'copy matrix
                        ' The copy's size is its source's; the up-downs are hidden in this dialog.
                        Gtp = CmbMatrix.Item(C1FlexGrid3(0, C1FlexGrid3.ColSel))

                        CmbMatrix.Item(cmb_Matrix.Text) = Gtp
                        _CopyMatrix()


                End Select
                ' Moves to the first element cell past the fixed row and column and puts the caret
                ' at the end of the editor text, so typing appends.
                Me.C1FlexGrid2.Select(1, 1)
                Me.txt_flexEdit.Focus()
                txt_flexEdit.Select(txt_flexEdit.Text.Length, 0)
            Case 4
        End Select
        PanelInput.Visible = False

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        PanelInput.Visible = False
    End Sub



    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PanelInput.Visible = False
    End Sub

    ''' <summary>
    ''' Lets backspace and key codes 45, 46 and 48–57 through to the grid. Enter and every other key
    ''' are marked handled and dropped.
    ''' </summary>
    Private Sub C1FlexGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyValue

            Case 13  ' ENTER
                e.Handled = True

            Case 8 ' BACKSPACE
                Exit Sub
            Case 45 ' MINUS (-)
                Exit Sub
            Case 46 ' PERIOD (.)
                Exit Sub
            Case 48 To 57           ' NUMERALS (0 - 9)

                Exit Sub

            Case Else
                e.Handled = True


        End Select

    End Sub

    ''' <summary>
    ''' Acts as a backspace. It deletes the character before the caret, or the one after it when the
    ''' caret is at position 0. In grid mode it works only in value columns, and an emptied cell is
    ''' reset to "0" so it is never blank.
    ''' </summary>
    Private Sub Edit_Click()
        Try
            If PanelInput.Visible Then


                If Me.TextBox1.SelectionStart > 0 Then
                    Me.TextBox1.Select(Me.TextBox1.SelectionStart - 1, 1)
                    Me.TextBox1.SelectedText = ""

                ElseIf Me.TextBox1.Text.Length > 0 Then
                    Me.TextBox1.Select(Me.TextBox1.SelectionStart, 1)
                    Me.TextBox1.SelectedText = ""
                End If

            Else
                If Me.C1FlexGrid1.ColSel > 1 Then
                    If Me.txt_flexEdit.SelectionStart > 0 Then
                        Me.txt_flexEdit.Select(Me.txt_flexEdit.SelectionStart - 1, 1)
                        Me.txt_flexEdit.SelectedText = ""

                    ElseIf Me.txt_flexEdit.Text.Length > 0 Then

                        Me.txt_flexEdit.Select(Me.txt_flexEdit.SelectionStart, 1)
                        Me.txt_flexEdit.SelectedText = ""
                    End If
                    If Me.txt_flexEdit.Text.Length = 0 Then
                        Me.txt_flexEdit.Text = "0"
                    End If
                End If


            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' In the input panel it only clears the typed N. Otherwise it clears the list and sets Last_N
    ''' to 0, so Populate_Grid rebuilds all Val_N rows as zero; with N = 4 it adds rows 0 to 3, and
    ''' N itself is kept.
    ''' </summary>
    Private Sub cmdClrAll_Click()
        If PanelInput.Visible Then
            Me.TextBox1.Text = ""
        ElseIf Val_N > 0 Then
            arrlst.Clear()
            Last_N = 0
            bool_flexStats = True
            Populate_Grid()
            bool_flexStats = False
            Apply_Style()
            Me.C1FlexGrid1.Select(1, 2)
        End If
    End Sub

    ''' <summary>
    ''' Inserts a keypad character at the caret. In the input panel only digits are accepted.
    ''' </summary>
    Public Sub Key_BoardClick(ByVal btn As String)
        Try
            If PanelInput.Visible Then
                Me.TextBox1.Focus()
                If IsNumeric(btn) Then
                    If TextBox1.Text = "" Or TextBox1.Text = "0" Then
                        Me.TextBox1.SelectedText = btn
                    Else
                        Me.TextBox1.SelectedText = btn
                    End If

                End If
            Else
                If Category = 5 Then 'statistics
                    ' Edits only a value column, and only when at least one row exists.
                    If Me.C1FlexGrid1.ColSel > 1 And Val_N > 0 Then

                        Dim last_val As String = Me.txt_flexEdit.Text

                        If IsNumeric(btn) Then
                            ' A digit replaces a lone "0" or empty text, so no leading zero builds
                            ' up; otherwise it is inserted at the caret.
                            If last_val = "" Or last_val = "0" Then
                                Me.txt_flexEdit.Select(0, Me.txt_flexEdit.Text.Length)
                                Me.txt_flexEdit.SelectedText = btn
                            Else
                                Me.txt_flexEdit.SelectedText = btn
                            End If

                        ElseIf btn = decimalSeparator Then
                            ' The decimal separator is inserted only if the text doesn't already
                            ' contain one.
                            If InStr(last_val, decimalSeparator) = 0 Then
                                Me.txt_flexEdit.SelectedText = btn
                            End If
                        ElseIf btn = "+/-" Then
                            ' Toggles the sign. If a minus is present, the first character is
                            ' dropped; otherwise a minus is prepended. The caret then moves to the
                            ' end.
                            If InStr(last_val, "-") Then
                                txt_flexEdit.Text = last_val.Substring(1, Len(last_val) - 1)
                            Else
                                txt_flexEdit.Text = "-" & last_val
                            End If
                            Me.txt_flexEdit.Select(Me.txt_flexEdit.Text.Length, 0)
                        End If
                    End If
                ElseIf Category = 11 Then ' matrix edit
                    ' Requires a cell past the fixed row and column and at least one matrix column
                    ' in C1FlexGrid3. The key handling repeats the statistics branch.
                    If Me.C1FlexGrid2.ColSel > 0 And Me.C1FlexGrid2.RowSel > 0 And Me.C1FlexGrid3.Cols.Count > 0 Then


                        Dim last_val As String = Me.txt_flexEdit.Text

                        If IsNumeric(btn) Then
                            If last_val = "" Or last_val = "0" Then
                                Me.txt_flexEdit.Select(0, Me.txt_flexEdit.Text.Length)
                                Me.txt_flexEdit.SelectedText = btn
                            Else
                                Me.txt_flexEdit.SelectedText = btn
                            End If

                        ElseIf btn = decimalSeparator Then
                            If InStr(last_val, decimalSeparator) = 0 Then
                                Me.txt_flexEdit.SelectedText = btn
                            End If
                        ElseIf btn = "+/-" Then
                            If InStr(last_val, "-") Then
                                txt_flexEdit.Text = last_val.Substring(1, Len(last_val) - 1)
                            Else
                                txt_flexEdit.Text = "-" & last_val
                            End If
                            Me.txt_flexEdit.Select(Me.txt_flexEdit.Text.Length, 0)
                        End If

                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Switches to matrix mode and lays out its function buttons with the labels in arr.
    ''' </summary>
    Public Sub mnu_Matrix()
        Dim arr() As String = {"[]", "DET", "ADJ", "TRA", "INV", "EIGV", "EIGL", "RANK", "FNRM", "SOLV", "DATA", "RESULT"}

        Try

            ' Category is set first so the layout calls below pick the matrix buttons over the
            ' statistics ones.
            Category = 11

            ' Device type 1 follows orientation, while device type 2 always uses the portrait
            ' layout.
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 642, 38, 26, 4, 43, arr)
                    Else
                        LandScape_Function_Button(2, 642, 38, 26, 240, 49, arr)
                    End If


                Case 2
                    Potrait_Function_Button(2, 642, 38, 26, 4, 43, arr)
            End Select

            Set_Location_Stats_Finance_Matrix()
            ' The tip buttons are created only once, guarded by bool_Tip.
            If bool_Tip = False Then
                Create_Tip()
                bool_Tip = True
            End If

            ' Matrix data is loaded only while Matrix1 is still Nothing, so later visits keep the
            ' matrices in memory.
            If Matrix1 Is Nothing Then
                Load_Matrix_Data()

            End If
            Set_Location_Matrix()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Places the matrix grids, result panel and tip button at fixed pixel positions for each
    ''' device and orientation. Device type 2 uses Tipbtn(2) and a shorter result area, and the
    ''' others use Tipbtn(1).
    ''' </summary>
    Private Sub Set_Location_Matrix()

        Tipbtn(0).Visible = False

        Select Case Device_Type
            Case 1

                If bool_Ptrt Then
                    Tipbtn(1).Visible = True : Tipbtn(2).Visible = False
                    Tipbtn(1).Top = 125 : Tipbtn(1).Left = 51
                    pnl_MatrixResult.Top = 154 : pnl_MatrixResult.Left = 1
                    C1FlexGrid3.Top = 99 : C1FlexGrid3.Left = 30
                    C1FlexGrid2.Top = 119 : C1FlexGrid2.Left = 1
                    C1FlexGrid2.Height = 129
                    Pic_GridLeft.Top = 99 : Pic_GridLeft.Left = 3
                    Pic_GridRight.Top = 99 : Pic_GridRight.Left = 213

                    ' The z-order puts the result panel above pbtn(17) and the tip button above
                    ' the panel.
                    pnl_MatrixResult.BringToFront()
                    pbtn(17).SendToBack()
                    Tipbtn(1).BringToFront()

                Else

                    Tipbtn(1).Visible = True : Tipbtn(2).Visible = False
                    Tipbtn(1).Top = 45 : Tipbtn(1).Left = 51
                    pnl_MatrixResult.Top = 74 : pnl_MatrixResult.Left = 1
                    C1FlexGrid3.Top = 45 : C1FlexGrid3.Left = 30
                    C1FlexGrid2.Top = 65 : C1FlexGrid2.Left = 1
                    C1FlexGrid2.Height = 105
                    Pic_GridLeft.Top = 45 : Pic_GridLeft.Left = 1
                    Pic_GridRight.Top = 45 : Pic_GridRight.Left = 211

                    pnl_MatrixResult.BringToFront()
                    pbtn(17).SendToBack()
                    Tipbtn(1).BringToFront()
                End If

            Case 2
                Tipbtn(1).Visible = False : Tipbtn(2).Visible = True
                Tipbtn(2).Top = 124 : Tipbtn(2).Left = 51
                pnl_MatrixResult.Top = 144 : pnl_MatrixResult.Left = 0
                pnl_MatrixResult.Height = 94
                C1FlexGrid4.Height = 74
                C1FlexGrid3.Top = 99 : C1FlexGrid3.Left = 30
                C1FlexGrid2.Top = 119 : C1FlexGrid2.Left = 1
                C1FlexGrid2.Height = 78
                Pic_GridLeft.Top = 99 : Pic_GridLeft.Left = 3
                Pic_GridRight.Top = 99 : Pic_GridRight.Left = 213

                pnl_MatrixResult.BringToFront()
                Tipbtn(2).BringToFront()
        End Select

        ' The keypad panel is repositioned only while it is already shown.
        If PnlStatistics.Visible Then
            Set_Location_Stats_Matrix_NumericPad()
        End If

    End Sub

    ''' <summary>
    ''' Dispatches on the Text that Create_Satistics_Matrix gave each button. Stats_ and Matrix_
    ''' names are commands, and key captions go to Key_BoardClick.
    ''' </summary>
    Private Sub Stats_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Button As PictureButton
        Try
            sound_play()
            Button = sender

            Select Case Button.Text

                Case "Stats_0"
                    Back_Click()
                    txt_focus()


                Case "Matrix_0"
                    ' The current matrix is saved before leaving the matrix screen.
                    Save_LastMatrix()
                    Back_Click()
                    txt_focus()


                Case "Stats_1"

                    Size_Click()


                Case "Stats_2"

                    Edit_Click()

                Case "Stats_3"

                    cmdClrAll_Click()


                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", decimalSeparator, "+/-"

                    Key_BoardClick(Button.Text)

                Case "Matrix_1"
                    _Show_Matrix_Created()

                Case "Matrix_2"
                    ' The chosen operation is recorded here and read later by btnOk_Click once the
                    ' size dialog is confirmed.
                    Matrix_btnClicked = Matrix_Operation.New_Matrix

                    Matrix_Size()


                Case "Matrix_3"
                    Matrix_btnClicked = Matrix_Operation.Copy_Matrix
                    Copy_Matrix()

                Case "Matrix_4"


                    Matrix_btnClicked = Matrix_Operation.Resize_matrix
                    Resize_Matrix()

                Case "Matrix_5"
                    ' The delete operation is recorded only when the matrix list grid has focus,
                    ' but _DeleteMatrix is called in either case.
                    If C1FlexGrid3.Focused Then _
                    Matrix_btnClicked = Matrix_Operation.Delete_matrix

                    _DeleteMatrix()
            End Select

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the 22 shared buttons, cropping normal and pressed images from one sprite sheet per
    ''' skin at (m, n). The skin also sets the panel and empty-grid background colour.
    ''' </summary>
    Public Sub Create_Satistics_Matrix()

        Dim I1, m, n As Integer
        Dim ImgPath, ImgPath1 As String
        Dim ImgBmp, PressBmp As Bitmap


        If Curr_Skin = 0 Then
            ImgPath = AppPath() & "/Function.gif"
            ImgPath1 = AppPath() & "/FunctionPressed.gif"
            ImgBmp = New Bitmap(ImgPath)

            PressBmp = New Bitmap(ImgPath1)
            PnlStatistics.BackColor = Color.FromArgb(82, 118, 135)
            Me.C1FlexGrid3.Styles.EmptyArea.BackColor = Color.FromArgb(82, 118, 135)

        ElseIf Curr_Skin = 1 Then
            ImgPath = AppPath() & "/Function1.gif"
            ImgPath1 = AppPath() & "/FunctionPressed1.gif"
            ImgBmp = New Bitmap(ImgPath)
            PressBmp = New Bitmap(ImgPath1)
            PnlStatistics.BackColor = Color.FromArgb(128, 128, 128)
            Me.C1FlexGrid3.Styles.EmptyArea.BackColor = Color.FromArgb(128, 128, 128)
        End If

        ' Indexes 0–3 are statistics commands, 4–15 the keypad and 16–21 matrix commands.
        Statsbtn = New PictureButton(21) {}

        For I1 = 0 To 21
            Statsbtn(I1) = New PictureButton
            PnlStatistics.Controls.Add(Statsbtn(I1))
            AddHandler Statsbtn(I1).Click, AddressOf Stats_Click
        Next

        int_Height = 22 : int_Width = 57
        m = 2
        n = 488


        Dim Command_Str As String
        Dim Left_Loc As Integer = 3
        Command_Str = "Stats_"

        ' Four 57-pixel command buttons are spaced 59 pixels apart on the top row.
        For I1 = 0 To 3
            Statsbtn(I1).Visible = True
            Statsbtn(I1).Text = Command_Str & CStr(I1)
            Statsbtn(I1).Bounds = New Rectangle(Left_Loc, 3, int_Width, int_Height)
            Statsbtn(I1).ForeColor = Color.Black
            Statsbtn(I1).BackgroundImage = Copy(ImgBmp, m, n)
            Statsbtn(I1).PressedImage = Copy(PressBmp, m, n)
            m = m + 59
            Left_Loc = Left_Loc + 59

        Next
        int_Height = 26 : int_Width = 38
        m = 2 : n = 511
        Left_Loc = 3
        Dim Top_Loc As Integer = 27
        For I1 = 4 To 15
            ' The keypad wraps once m passes 234. Starting at 2 with a step of 39, the seventh key
            ' would sit at 236, so there are two rows of six, and sprite row n moves down 27 with
            ' each row.
            If m > 234 Then
                m = 2 : n = n + 27
                Left_Loc = 3
                Top_Loc = Top_Loc + 27
            End If
            Statsbtn(I1).Visible = True
            Statsbtn(I1).Text = CStr(I1 - 3)
            Statsbtn(I1).Bounds = New Rectangle(Left_Loc, Top_Loc, int_Width, int_Height)
            Statsbtn(I1).ForeColor = Color.Black
            Statsbtn(I1).BackgroundImage = Copy(ImgBmp, m, n)
            Statsbtn(I1).PressedImage = Copy(PressBmp, m, n)
            m = m + 39
            Left_Loc = Left_Loc + 39

        Next
        Command_Str = "Matrix_"
        int_Height = 22 : int_Width = 38
        m = 2 : n = 565
        Left_Loc = 3
        ' Six matrix command buttons take the same top row as the statistics ones. Only one set is
        ' visible at a time.
        For I1 = 16 To 21
            Statsbtn(I1).Visible = True
            Statsbtn(I1).Text = Command_Str & CStr(I1 - 16)
            Statsbtn(I1).Bounds = New Rectangle(Left_Loc, 3, int_Width, int_Height)
            Statsbtn(I1).ForeColor = Color.Black
            Statsbtn(I1).BackgroundImage = Copy(ImgBmp, m, n)
            Statsbtn(I1).PressedImage = Copy(PressBmp, m, n)
            m = m + 39
            Left_Loc = Left_Loc + 39

        Next

        ' The crops are used after their source sheets are disposed, so Copy must return images
        ' that don't depend on the source.
        ImgBmp.Dispose()
        PressBmp.Dispose()

        ' The last three keys are renamed from "10"–"12" to 0, separator and sign, giving rows 1–6
        ' and 7, 8, 9, 0, separator, +/-.
        Me.Statsbtn(13).Text = "0"
        Me.Statsbtn(14).Text = decimalSeparator
        Statsbtn(15).Text = "+/-"

    End Sub

    ''' <summary>
    ''' Shows the keypad panel with the command set for the current Category, then lays out keys and
    ''' the statistics grid for the device and orientation.
    ''' </summary>
    Private Sub Set_Location_Stats_Matrix_NumericPad()

        PnlStatistics.Visible = True
        If Category = 5 Then
            Hide_Matrix_Button()

        ElseIf Category = 11 Then
            Hide_Statistics_Button()

        End If
        Select Case Device_Type
            Case 1
                Dim Left_Loc As Integer
                Dim Top_Loc As Integer
                If bool_Ptrt Then
                    Left_Loc = 3
                    Top_Loc = 27

                    For I1 As Integer = 4 To 15
                        If Left_Loc > 234 Then
                            Left_Loc = 3
                            Top_Loc = Top_Loc + 27
                        End If
                        Statsbtn(I1).Top = Top_Loc
                        Statsbtn(I1).Left = Left_Loc


                        Left_Loc = Left_Loc + 39

                    Next
                    PnlStatistics.Width = 240
                    PnlStatistics.Height = 275
                    Label6.Top = 82 : Label7.Top = 82
                    C1FlexGrid1.Top = 102
                    C1FlexGrid1.Height = 153
                    PanelInput.Top = 80
                Else
                    ' In landscape the keypad starts at x 240 and wraps once x passes 280. The
                    ' steps 240 then 279 give two keys per row, six rows 28 pixels apart.
                    Left_Loc = 240
                    Top_Loc = 3
                    For I1 As Integer = 4 To 15
                        If Left_Loc > 280 Then
                            Left_Loc = 240
                            Top_Loc = Top_Loc + 28
                        End If
                        Statsbtn(I1).Top = Top_Loc
                        Statsbtn(I1).Left = Left_Loc


                        Left_Loc = Left_Loc + 39

                    Next
                    PnlStatistics.Width = 320
                    PnlStatistics.Height = 170
                    Label6.Top = 28 : Label7.Top = 28
                    C1FlexGrid1.Top = 45
                    C1FlexGrid1.Height = 125
                    PanelInput.Top = 30
                End If

            Case 2

                Dim Left_Loc As Integer = 3
                Dim Top_Loc As Integer = 27

                For I1 As Integer = 4 To 15
                    If Left_Loc > 234 Then
                        Left_Loc = 3
                        Top_Loc = Top_Loc + 27
                    End If
                    Statsbtn(I1).Top = Top_Loc
                    Statsbtn(I1).Left = Left_Loc


                    Left_Loc = Left_Loc + 39

                Next
                PnlStatistics.Width = 240
                PnlStatistics.Height = 196
                Label6.Top = 82 : Label7.Top = 82
                C1FlexGrid1.Top = 102
                C1FlexGrid1.Height = 96
                PanelInput.Top = 80
        End Select
        Me.PnlStatistics.BringToFront()
        ' The editor box is placed again after the grid moves.
        txt_flexEdit_Position()
    End Sub



    ''' <summary>
    ''' Swaps the statistics view for the matrix view: statistics command buttons and grid are
    ''' hidden, and matrix buttons, grids and side pictures are shown.
    ''' </summary>
    Public Sub Hide_Statistics_Button()
        Dim I1 As Integer
        For I1 = 0 To 3
            Statsbtn(I1).Visible = False
        Next
        For I1 = 16 To 21
            Statsbtn(I1).Visible = True
        Next
        Me.C1FlexGrid1.Visible = False
        Me.C1FlexGrid2.Visible = True : Me.C1FlexGrid3.Visible = True
        Me.Pic_GridLeft.Visible = True : Me.Pic_GridRight.Visible = True
    End Sub

End Class
