' Builds the date/time form's on-screen keypad and menu panel out of PictureButtons, and routes
' their clicks to calculation, clearing and editing routines. Create_Keypad fills btn_Keypad and
' gives each button an image cropped by Copy from skin sprite sheets, sized by the shared
' int_width and int_height fields. It must run before Set_Location_Solver_NumericPad, which only
' moves buttons that already exist to suit the device and orientation. Each button's Text is the
' key that KeyPad_Click uses to choose an action. The editing routines act on whichever TextBox
' inside Panel2 has focus.
Option Explicit On

Partial Public Class Date_Time
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"


#End Region
#Region "SOLVER MODULE"
    ''' <summary>
    ''' Moves the existing keypad buttons for the current Device_Type and, on device type 1, for
    ''' portrait or landscape. For any other Device_Type nothing is moved.
    ''' </summary>
    Private Sub Set_Location_Solver_NumericPad()
        Dim int_X As Int32
        Dim int_Y As Int32
        Dim j As Int32
        Select Case Device_Type
            Case 1
                If bool_Ptrt = True Then
                    int_X = 3
                    int_Y = 188
                    ' Digit keys 5 to 16 advance 39 pixels per column and wrap once int_X passes
                    ' 234, so the columns fall at 3, 42, 81, 120, 159 and 198. That gives two rows
                    ' of six buttons, 27 pixels apart.
                    For j = 5 To 16
                        If int_X > 234 Then
                            int_X = 3
                            int_Y = int_Y + 27
                        End If
                        btn_Keypad(j).Top = int_Y
                        btn_Keypad(j).Left = int_X
                        int_X = int_X + 39
                    Next
                    ' Buttons 17 and 18 take the positions just given to 15 and 16, so these lines
                    ' must follow the loop.
                    btn_Keypad(17).Top = btn_Keypad(15).Top
                    btn_Keypad(17).Left = btn_Keypad(15).Left
                    btn_Keypad(18).Top = btn_Keypad(16).Top
                    btn_Keypad(18).Left = btn_Keypad(16).Left
                Else
                    ' In landscape the wrap limit of 282 allows only columns 240 and 279 (318
                    ' wraps), so the twelve keys form six rows of two, 28 pixels apart, down the
                    ' right side.
                    int_X = 240
                    int_Y = 20
                    For j = 5 To 16
                        If int_X > 282 Then
                            int_X = 240
                            int_Y = int_Y + 28
                        End If
                        btn_Keypad(j).Top = int_Y
                        btn_Keypad(j).Left = int_X
                        int_X = int_X + 39
                    Next
                    btn_Keypad(17).Top = btn_Keypad(15).Top
                    btn_Keypad(17).Left = btn_Keypad(15).Left
                    btn_Keypad(18).Top = btn_Keypad(16).Top
                    btn_Keypad(18).Left = btn_Keypad(16).Left
                End If
            ' Device type 2 also moves the three action buttons and the menu button, which case 1
            ' leaves where Create_Keypad put them.
            Case 2
                int_X = 3
                int_Y = 159
                For j = 1 To 3
                    btn_Keypad(j).Top = int_Y
                    btn_Keypad(j).Left = int_X
                    int_X = int_X + 53
                Next
                int_Y = 159
                int_X = 163
                btn_Keypad(4).Top = int_Y
                btn_Keypad(4).Left = int_X
                int_X = 3
                int_Y = 186
                For j = 5 To 16
                    If int_X > 234 Then
                        int_X = 3
                        int_Y = int_Y + 27
                    End If
                    btn_Keypad(j).Top = int_Y
                    btn_Keypad(j).Left = int_X
                    int_X = int_X + 39
                Next
                btn_Keypad(17).Top = btn_Keypad(15).Top
                btn_Keypad(17).Left = btn_Keypad(15).Left
                btn_Keypad(18).Top = btn_Keypad(16).Top
                btn_Keypad(18).Left = btn_Keypad(16).Left
        End Select
    End Sub
    ''' <summary>
    ''' Builds all 27 keypad buttons, gives each a bounds rectangle and normal and pressed images
    ''' cut from the skin sheets, and hooks every one to KeyPad_Click.
    ''' </summary>
    Public Sub Create_Keypad()
        Dim bmp_FuncNormal As System.Drawing.Bitmap
        Dim bmp_FuncPressed As System.Drawing.Bitmap
        Dim int_X As Int32
        Dim int_Y As Int32
        Dim int_left As Int32
        Dim int_top As Int32

        ' Curr_Skin picks which sprite sheets to load. For any value other than 0 or 1 no bitmap
        ' is loaded.
        If Curr_Skin = 0 Then
            bmp_FuncNormal = New System.Drawing.Bitmap(AppPath() & "/Function.gif")
            bmp_FuncPressed = New System.Drawing.Bitmap(AppPath() & "/FunctionPressed.gif")
        ElseIf Curr_Skin = 1 Then
            bmp_FuncNormal = New System.Drawing.Bitmap(AppPath() & "/Function1.gif")
            bmp_FuncPressed = New System.Drawing.Bitmap(AppPath() & "/FunctionPressed1.gif")

        End If
        ' Allocates indices 0 to 27. Index 0 is never filled, and buttons are addressed from 1.
        ReDim btn_Keypad(27)
        'palette for buttons
        For i = 1 To 18
            btn_Keypad(i) = New PictureButton
            Me.Controls.Add(btn_Keypad(i))
            AddHandler btn_Keypad(i).Click, AddressOf KeyPad_Click
        Next
        For i = 19 To 27
            btn_Keypad(i) = New PictureButton
            Panel2.Controls.Add(btn_Keypad(i))
            AddHandler btn_Keypad(i).Click, AddressOf KeyPad_Click

        Next

        ' int_height and int_width are form-level fields that Copy reads as the crop size, so each
        ' group sets them before calling Copy.
        int_height = 20
        int_width = 33
        int_X = 161
        int_Y = 226
        int_left = 195
        btn_Keypad(19).Visible = True
        btn_Keypad(19).Text = "_lst1"
        btn_Keypad(19).Bounds = New Rectangle(int_left, 2, int_width, int_height)
        btn_Keypad(19).ForeColor = System.Drawing.Color.Black
        btn_Keypad(19).BackgroundImage = Copy(bmp_FuncNormal, int_X, int_Y)
        btn_Keypad(19).PressedImage = Copy(bmp_FuncPressed, int_X, int_Y)
        btn_Keypad(19).BringToFront()



        ' Buttons 20 to 22 get the texts btn_16 to btn_18 and stack at tops 24, 68 and 112 in a
        ' 60-pixel column at left 168. All three use the same sprite at (161,163).
        int_height = 20
        int_width = 60
        int_X = 161
        int_Y = 163
        int_left = 168
        int_top = 24
        For i = 20 To 22
            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = "btn_" & (i - 4)
            btn_Keypad(i).Bounds = New Rectangle(int_left, int_top, int_width, int_height)
            btn_Keypad(i).ForeColor = System.Drawing.Color.Black
            btn_Keypad(i).BackgroundImage = Copy(bmp_FuncNormal, int_X, int_Y)
            btn_Keypad(i).PressedImage = Copy(bmp_FuncPressed, int_X, int_Y)
            int_top = int_top + 44
        Next


        ' Buttons 23 to 25 get btn_19 to btn_21 and stack at the same tops in a column at left
        ' 102, each cut from (161,205).
        int_X = 161
        int_Y = 205
        int_left = 102
        int_top = 24
        For i = 23 To 25
            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = "btn_" & (i - 4)
            btn_Keypad(i).Bounds = New Rectangle(int_left, int_top, int_width, int_height)
            btn_Keypad(i).ForeColor = System.Drawing.Color.Black
            btn_Keypad(i).BackgroundImage = Copy(bmp_FuncNormal, int_X, int_Y)
            btn_Keypad(i).PressedImage = Copy(bmp_FuncPressed, int_X, int_Y)
            int_top = int_top + 44
        Next

        ' Buttons 26 and 27 get btn_22 and btn_23. With an 88-pixel step they land at (102,24) and
        ' (102,112), the same rectangles as buttons 23 and 25.
        int_X = 161
        int_Y = 184
        int_left = 102
        int_top = 24
        For i = 26 To 27
            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = "btn_" & (i - 4)
            btn_Keypad(i).Bounds = New Rectangle(int_left, int_top, int_width, int_height)
            btn_Keypad(i).ForeColor = System.Drawing.Color.Black
            btn_Keypad(i).BackgroundImage = Copy(bmp_FuncNormal, int_X, int_Y)
            btn_Keypad(i).PressedImage = Copy(bmp_FuncPressed, int_X, int_Y)
            int_top = int_top + 88
        Next

        int_height = 26
        int_width = 52
        int_X = 161
        int_Y = 1
        int_left = 3
        int_top = 161
        ' The wrap test makes every action button use sprite column 161. Button 1 crops at y=1,
        ' then int_X becomes 214, which is over 200, so button 2 resets to x=161, y=28 and button
        ' 3 to y=55. On screen they go side by side at lefts 3, 56 and 109.
        For i = 1 To 3
            If int_X > 200 Then
                int_X = 161
                int_Y = int_Y + 27
            End If
            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = "btn_" & i
            btn_Keypad(i).Bounds = New Rectangle(int_left, int_top, int_width, int_height)
            btn_Keypad(i).ForeColor = System.Drawing.Color.Black
            btn_Keypad(i).BackgroundImage = Copy(bmp_FuncNormal, int_X, int_Y)
            btn_Keypad(i).PressedImage = Copy(bmp_FuncPressed, int_X, int_Y)

            int_left = int_left + 53
            int_X = int_X + 53
        Next

        int_height = 26
        int_width = 38
        int_X = 2
        int_Y = 511
        int_left = 3
        int_top = 188
        ' The twelve number keys sit in a grid of six per row: x runs 2, 41, ..., 197, and the
        ' next value, 236, wraps. The screen row drops from top 188 to 215 while the sprite row
        ' drops from 511 to 538.
        For i = 5 To 16
            If int_X > 200 Then
                int_X = 2
                int_Y = int_Y + 27
                int_left = 3
                int_top = int_top + 27
            End If
            btn_Keypad(i).Visible = True
            ' This yields Texts "1" to "12". Keys 5 to 13 keep "1" to "9", and keys 14 to 16 are
            ' relabelled at the end of this method.
            btn_Keypad(i).Text = (i - 4)
            btn_Keypad(i).Bounds = New Rectangle(int_left, int_top, int_width, int_height)
            btn_Keypad(i).ForeColor = System.Drawing.Color.Black
            btn_Keypad(i).BackgroundImage = Copy(bmp_FuncNormal, int_X, int_Y)
            btn_Keypad(i).PressedImage = Copy(bmp_FuncPressed, int_X, int_Y)
            int_X = int_X + 39
            int_left = int_left + 39
        Next


        ' Buttons 17 and 18 are btn_13 and btn_14, the cursor-left and cursor-right keys. Their
        ' lefts 160 and 199 on top 215 nearly match keys 15 and 16 in the second grid row.
        int_height = 26
        int_width = 38
        int_X = 162
        int_Y = 266
        int_left = 160
        int_top = 215
        For i = 17 To 18
            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = "btn_" & (i - 4)
            btn_Keypad(i).Bounds = New Rectangle(int_left, int_top, int_width, int_height)
            btn_Keypad(i).ForeColor = System.Drawing.Color.Black
            btn_Keypad(i).BackgroundImage = Copy(bmp_FuncNormal, int_X, int_Y)
            btn_Keypad(i).PressedImage = Copy(bmp_FuncPressed, int_X, int_Y)
            int_X = int_X + 39
            int_left = int_left + 39
        Next

        ' Copy draws into new bitmaps, so the source sheets can be disposed once every crop from
        ' them is made.
        If bmp_FuncNormal IsNot Nothing Then bmp_FuncNormal.Dispose()
        If bmp_FuncPressed IsNot Nothing Then bmp_FuncPressed.Dispose()
        If Curr_Skin = 0 Then
            bmp_FuncNormal = New System.Drawing.Bitmap(AppPath() & "/MxCalc_Potrait.gif")
            bmp_FuncPressed = New System.Drawing.Bitmap(AppPath() & "/MxCalc_PotraitPressed.gif")
        ElseIf Curr_Skin = 1 Then
            bmp_FuncNormal = New System.Drawing.Bitmap(AppPath() & "/MxCalc_Potrait1.gif")
            bmp_FuncPressed = New System.Drawing.Bitmap(AppPath() & "/MxCalc_PotraitPressed1.gif")
        End If

        ' The menu button comes from a different sheet, the portrait images, so the sheet is
        ' swapped before this single crop at (164,43).
        int_height = 26
        int_width = 73
        int_X = 164
        int_Y = 43
        int_left = 163
        btn_Keypad(4).Visible = True
        btn_Keypad(4).Text = "btn_Menu"
        btn_Keypad(4).Bounds = New Rectangle(int_left, 161, int_width, int_height)
        btn_Keypad(4).ForeColor = System.Drawing.Color.Black
        btn_Keypad(4).BackgroundImage = Copy(bmp_FuncNormal, int_X, int_Y)
        btn_Keypad(4).PressedImage = Copy(bmp_FuncPressed, int_X, int_Y)
        If bmp_FuncNormal IsNot Nothing Then bmp_FuncNormal.Dispose()
        If bmp_FuncPressed IsNot Nothing Then bmp_FuncPressed.Dispose()

        ' These replace the numeric Texts given by the grid loop: the "0" key, the current decimal
        ' separator and the sign key. KeyPad_Click matches on these exact strings.
        btn_Keypad(14).Text = "0"
        btn_Keypad(15).Text = decimalSeparator
        btn_Keypad(16).Text = "+/-"
    End Sub
    ''' <summary>
    ''' Shared click handler for every keypad button. It dispatches on the sender's Text, so
    ''' renaming a button's Text changes what it does. Any exception in a handler is shown in a
    ''' message box.
    ''' </summary>
    Private Sub KeyPad_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            sound_play()
            Dim m_Button As PictureButton = CType(sender, PictureButton)

            ' The action keys btn_1 to btn_3 and the digit keys do nothing while Panel_Menu is
            ' visible. The other cases run whether or not the menu is shown.
            Select Case m_Button.Text
                Case "btn_Menu"
                    ' Menu buttons are loaded only while bool_Menu is False. The panel is then
                    ' repositioned and shown.
                    If bool_Menu = False Then
                        Load_buttons()
                    End If
                    Set_Location_Menu()
                    Panel_Menu.Visible = True
                Case "btn_1"
                    If Panel_Menu.Visible = False Then
                        Calculate()
                    End If
                Case "btn_2"
                    If Panel_Menu.Visible = False Then
                        Clear()
                    End If
                Case "btn_3"
                    If Panel_Menu.Visible = False Then
                        Delete()
                    End If
                Case "_lst1"
                    DateTime_Click()
                ' decimalSeparator is a variable, which VB allows in a Case list. The separator
                ' and "+/-" reach Key_BoardClick, but it takes no action for them.
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", decimalSeparator, "+/-"
                    If Panel_Menu.Visible = False Then
                        Key_BoardClick(m_Button.Text)
                    End If
                ' btn_16 to btn_23 are buttons 20 to 27 in Panel2, and each calls its matching
                ' calculation or add/remove handler directly.
                Case "btn_16"
                    btn_FromCalc_Click()
                Case "btn_17"
                    btn_IntrevalCalc_Click()
                Case "btn_18"
                    btn_ToCalc_Click()
                Case "btn_19"
                    btn_FAddRemove_Click()
                Case "btn_20"
                    btn_AddRemove_Click()
                Case "btn_21"
                    btn_TAddRemove_Click()
                Case "btn_22"
                    btn_FromNow_Click()
                Case "btn_23"
                    btn_ToNow_Click()
                ' btn_13 and btn_14 are buttons 17 and 18, not the number keys, which carry plain
                ' digit Texts.
                Case "btn_13"
                    Move_Cursor_Left()
                Case "btn_14"
                    Move_Cursor_Right()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Empties the input and result boxes of the mode selected by bool_Time. Date mode clears the
    ''' From and To day-to-second boxes. Time mode clears the tF and tT day, hour, minute and second
    ''' boxes. Both modes clear the R result boxes.
    ''' </summary>
    Public Sub Clear()
        If bool_Time = False Then
            txt_FDay.Text = ""
            txt_FMonth.Text = ""
            txt_FYear.Text = ""
            txt_FHour.Text = ""
            txt_FMin.Text = ""
            txt_FSec.Text = ""
            txt_TDay.Text = ""
            txt_TMonth.Text = ""
            txt_TYear.Text = ""
            txt_THour.Text = ""
            txt_TMin.Text = ""
            txt_TSec.Text = ""
            txt_RDay.Text = ""
            txt_RHour.Text = ""
            txt_RMin.Text = ""
            txt_RSec.Text = ""
        ElseIf bool_Time = True Then
            txt_tFDay.Text = ""
            txt_tFHour.Text = ""
            txt_tFMin.Text = ""
            txt_tFSec.Text = ""
            txt_tTDay.Text = ""
            txt_tTHour.Text = ""
            txt_tTMin.Text = ""
            txt_tTSec.Text = ""
            txt_RDay.Text = ""
            txt_RHour.Text = ""
            txt_RMin.Text = ""
            txt_RSec.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Types a digit into the focused TextBox in Panel2, then keeps the dependent fields and ranges
    ''' in step. For example, typing "5" after "2" in an hour box gives "25", which is above 23, so
    ''' the last character is removed, leaving "2".
    ''' </summary>
    Public Sub Key_BoardClick(ByVal btn_text As String)
        If btn_text = decimalSeparator Or btn_text = "+/-" Then
        Else
            Dim ctl As Control
            Dim ctl1 As TextBox
            For Each ctl In Panel2.Controls
                If TypeOf ctl Is System.Windows.Forms.TextBox And ctl.Focused = True Then
                    ctl1 = ctl
                    ' Deleting the selection first makes a typed digit replace selected text. It
                    ' also frees room before the MaxLength check.
                    ctl1.SelectedText = ""
                    ' Once the box holds MaxLength characters, further digits are ignored.
                    If ctl1.Text.Length < ctl1.MaxLength Then
                        ctl1.SelectedText = btn_text
                        ' The caret is moved to the end after every insertion, even when the digit
                        ' went into the middle.
                        ctl1.Select(ctl1.Text.Length, 0)
                        If ctl1 Is txt_TDay Then
                            To_Day_Month_Change()
                        ElseIf ctl1 Is txt_TMonth Then
                            To_Month_Day_Change()
                        ElseIf ctl1 Is txt_TYear Then
                            To_Year_Change()
                        ElseIf ctl1 Is txt_FDay Then
                            From_Day_Month_Change()
                        ElseIf ctl1 Is txt_FMonth Then
                            From_Month_Day_Change()
                        ElseIf ctl1 Is txt_FYear Then
                            From_Year_Change()
                        ElseIf ctl1 Is txt_FHour Or ctl1 Is txt_THour Then
                            ' The Text is compared with a number, so VB converts it to a numeric
                            ' value for the test.
                            If ctl1.Text > 23 Then
                                ctl1.Select(ctl1.Text.Length - 1, 1)
                                ctl1.SelectedText = ""
                            End If
                        ElseIf ctl1 Is txt_FMin Or ctl1 Is txt_FSec Or ctl1 Is txt_TMin Or ctl1 Is txt_TSec Then
                            If ctl1.Text > 59 Then
                                ctl1.Select(ctl1.Text.Length - 1, 1)
                                ctl1.SelectedText = ""

                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Backspace-style delete in the focused Panel2 TextBox. It removes the character before the
    ''' caret, or the first character when the caret is at position 0.
    ''' </summary>
    Public Sub Delete()
        Dim ctl As Control
        Dim ctl1 As TextBox
        For Each ctl In Panel2.Controls
            If TypeOf ctl Is System.Windows.Forms.TextBox And ctl.Focused = True Then
                ctl1 = ctl
                If ctl1.SelectionStart > 0 Then
                    ctl1.Select(ctl1.SelectionStart - 1, 1)
                    ctl1.SelectedText = ""
                    Control_Edit(ctl1)
                Else
                    ' At position 0 it deletes forward instead, and only when the box is not
                    ' empty.
                    If ctl1.Text.Length > 0 Then
                        ctl1.Select(ctl1.SelectionStart, 1)
                        ctl1.SelectedText = ""
                        Control_Edit(ctl1)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reruns the day, month or year change handler for the date box just edited. It skips an
    ''' emptied box, and hour, minute and second boxes have no handler here.
    ''' </summary>
    Public Sub Control_Edit(ByVal ctl1 As TextBox)
        If ctl1.Text.Length > 0 Then
            If ctl1 Is txt_TDay Then
                To_Day_Month_Change()
            ElseIf ctl1 Is txt_TMonth Then
                To_Month_Day_Change()
            ElseIf ctl1 Is txt_TYear Then
                To_Year_Change()
            ElseIf ctl1 Is txt_FDay Then
                From_Day_Month_Change()
            ElseIf ctl1 Is txt_FMonth Then
                From_Month_Day_Change()
            ElseIf ctl1 Is txt_FYear Then
                From_Year_Change()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Chooses the From, To or interval calculation by which group of boxes has focus in the
    ''' current bool_Time mode, then returns focus to that group's day box. With nothing focused,
    ''' nothing is computed.
    ''' </summary>
    Private Sub Calculate()
        If bool_Time = False Then
            If txt_FDay.Focused = True Or txt_FMonth.Focused = True Or txt_FYear.Focused = True Or txt_FHour.Focused = True Or txt_FMin.Focused = True Or txt_FSec.Focused = True Then
                btn_FromCalc_Click()
                txt_FDay.Focus()
                Exit Sub
            ElseIf txt_TDay.Focused = True Or txt_TMonth.Focused = True Or txt_TYear.Focused = True Or txt_THour.Focused = True Or txt_TMin.Focused = True Or txt_TSec.Focused = True Then
                btn_ToCalc_Click()
                txt_TDay.Focus()
                Exit Sub
            ElseIf txt_RDay.Focused = True Or txt_RMin.Focused = True Or txt_RHour.Focused = True Or txt_RSec.Focused = True Then
                btn_IntrevalCalc_Click()
                txt_RDay.Focus()
            End If

        ElseIf bool_Time = True Then
            If txt_tFDay.Focused = True Or txt_tFHour.Focused = True Or txt_tFMin.Focused = True Or txt_tFSec.Focused = True Then
                btn_FromCalc_Click()
                txt_tFDay.Focus()
                Exit Sub
            ElseIf txt_tTDay.Focused = True Or txt_tTHour.Focused = True Or txt_tTMin.Focused = True Or txt_tTSec.Focused = True Then
                btn_ToCalc_Click()
                txt_tTDay.Focus()
                Exit Sub
            ElseIf txt_RDay.Focused = True Or txt_RMin.Focused = True Or txt_RHour.Focused = True Or txt_RSec.Focused = True Then
                btn_IntrevalCalc_Click()
                txt_RDay.Focus()
            End If


        End If
    End Sub
    ''' <summary>
    ''' Moves the caret one place left in the focused Panel2 TextBox, collapsing any selection.
    ''' Exceptions are ignored.
    ''' </summary>
    Private Sub Move_Cursor_Left()
        Try
            Dim ctl As Control
            Dim ctl1 As TextBox
            For Each ctl In Panel2.Controls
                If TypeOf ctl Is System.Windows.Forms.TextBox And ctl.Focused = True Then
                    ctl1 = ctl
                    If ctl1.SelectionStart > 0 Then
                        ctl1.Select(ctl1.SelectionStart - 1, 0)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Moves the caret one place right with no upper bound check. Any exception raised is ignored.
    ''' </summary>
    Private Sub Move_Cursor_Right()
        Try
            Dim ctl As Control
            Dim ctl1 As TextBox
            For Each ctl In Panel2.Controls
                If TypeOf ctl Is System.Windows.Forms.TextBox And ctl.Focused = True Then
                    ctl1 = ctl
                    ctl1.Select(ctl1.SelectionStart + 1, 0)
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Crops an int_width by int_height region starting at (Top_X, Top_Y) of srcBitmap into a new
    ''' bitmap of the same size. The size comes from the shared fields, not from parameters. On any
    ''' exception it returns Nothing.
    ''' </summary>
    Public Function Copy(ByVal srcBitmap As System.Drawing.Bitmap, ByVal Top_X As Int32, ByVal Top_Y As Int32) As System.Drawing.Bitmap

        Try

            ' Create the new bitmap and associated graphics object
            Dim bmp As New System.Drawing.Bitmap(int_width, int_height)
            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
            ' The source rectangle takes the crop size from the same fields, so it matches the new
            ' bitmap and the crop is drawn at (0,0) without scaling.
            Dim srcRect As Rectangle = New Rectangle(Top_X, Top_Y, int_width, int_height)
            ' Draw the specified section of the source bitmap to the new one
            g.DrawImage(srcBitmap, 0, 0, srcRect, GraphicsUnit.Pixel)

            ' Clean up
            g.Dispose()

            ' Return the bitmap
            Copy = bmp

        Catch ex As Exception

        End Try

    End Function
#End Region
#Region "MENU  MODULE"

    ''' <summary>
    ''' Places the menu panel for the device type and orientation, mirroring the cases in
    ''' Set_Location_Solver_NumericPad. Exceptions are ignored.
    ''' </summary>
    Private Sub Set_Location_Menu()

        Try
            Select Case Device_Type

                Case 1
                    If bool_Ptrt = True Then
                        Panel_Menu.Top = 43
                        Panel_Menu.Left = 5
                    Else
                        Panel_Menu.Top = 1
                        Panel_Menu.Left = 2
                    End If

                Case 2
                    Panel_Menu.Top = 38
                    Panel_Menu.Left = 6
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates the hidden menu panel and its 23 PictureButtons, indices 0 to 22, all wired to
    ''' Menu_Click. Their bounds and images are not set here. The btn_Menu case repositions and
    ''' shows the panel.
    ''' </summary>
    Public Sub Create_Menu()

        Dim i As Integer = 0

        Panel_Menu = New System.Windows.Forms.Panel
        Panel_Menu.Bounds = New System.Drawing.Rectangle(1, 2, 230, 200)
        Me.Controls.Add(Panel_Menu)
        Panel_Menu.BringToFront()
        i = 0

        ReDim Menubtn(22)
        For i = 0 To 22
            Menubtn(i) = New PictureButton
            Panel_Menu.Controls.Add(Menubtn(i))
            AddHandler Menubtn(i).Click, AddressOf Menu_Click
        Next
        ' The panel stays hidden until btn_Menu is pressed, and that visibility is what the
        ' Panel_Menu.Visible checks in KeyPad_Click test.
        Panel_Menu.Visible = False
    End Sub
#End Region
End Class
