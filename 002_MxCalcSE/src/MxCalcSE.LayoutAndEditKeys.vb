' Lays out the calculator keypad for portrait or landscape, serves the clear, delete, percent and
' memory keys, and places the side panels for the current device and orientation. Potrait and
' Landscape position the pbtn buttons and give each one the slice of a full-screen skin image that
' lies under its own bounds. Copy cuts out that slice using the shared int_Width and int_Height
' fields, so those fields must be set before each Copy call. Both layout routines set bool_Ptrt
' before calling Set_Location_Menu and Set_location_K, which read it to choose positions. Category
' switches the clear, delete and memory keys between the expression box, the tip fields and the
' From/To fields, and strmem holds the memory value as text.
Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form

#Region "Decleration"
#End Region

    ''' <summary>
    ''' Builds the portrait keypad in four parts: a 2x2 block of OTH keys at the upper right, a row
    ''' of five MID keys, a 5x4 grid of main keys labelled from arr_String, and the MENU key. It
    ''' then applies the form colour and repositions the menu and Panel4. Any exception, such as a
    ''' missing image file, is swallowed, and the layout stays as far as it got.
    ''' </summary>
    Public Sub Potrait()
        Try
            Dim bitmap1 As Bitmap
            Dim cpybitmap1 As Bitmap
            ' Skin 0 and skin 1 each use a normal image and a pressed image of the whole portrait
            ' layout. The same rectangle is copied from both images, so a key's two states line
            ' up.
            If Curr_Skin = 0 Then
                bitmap1 = New Bitmap(AppPath() & "/MxCalc_Potrait.gif")
                cpybitmap1 = New Bitmap(AppPath() & "/MxCalc_PotraitPressed.gif")
            ElseIf Curr_Skin = 1 Then
                bitmap1 = New Bitmap(AppPath() & "/MxCalc_Potrait1.gif")
                cpybitmap1 = New Bitmap(AppPath() & "/MxCalc_PotraitPressed1.gif")
            End If

            Dim int_Left As Integer
            Dim int_Top As Integer
            Dim str_name As String
            ' These are class fields, not locals, because Copy reads them to size each slice. They
            ' must match the Bounds given to the button.
            int_Height = 26
            int_Width = 38

            int_Left = 164
            int_Top = 70
            str_name = "OTH"
            ' The wrap test keeps two keys per row. Left runs 164, then 201, then 238, which
            ' exceeds 237, so key 14 restarts at 164 one row lower at top 97, and key 15 sits at
            ' 201, 97.
            For i As Integer = 12 To 15
                If int_Left > 237 Then
                    int_Left = 164
                    int_Top += 27
                End If
                pbtn(i).Visible = True
                pbtn(i).Text = str_name & CStr(i)
                pbtn(i).Bounds = New Rectangle(int_Left, int_Top, int_Width, int_Height)
                pbtn(i).ForeColor = Color.Black
                pbtn(i).BackgroundImage = Copy(bitmap1, int_Left, int_Top)
                pbtn(i).PressedImage = Copy(cpybitmap1, int_Left, int_Top)
                int_Left += 37
            Next i
            int_Height = 26
            int_Width = 45

            int_Left = 4
            int_Top = 125
            str_name = "MID"
            ' Five keys sit at left 4, 51, 98, 145 and 192 on a single row at top 125, so no wrap
            ' test is needed.
            For i As Integer = 16 To 20
                pbtn(i).Visible = True
                pbtn(i).Text = str_name & CStr(i)
                pbtn(i).Bounds = New Rectangle(int_Left, int_Top, int_Width, int_Height)
                pbtn(i).ForeColor = Color.Black
                pbtn(i).BackgroundImage = Copy(bitmap1, int_Left, int_Top)
                pbtn(i).PressedImage = Copy(cpybitmap1, int_Left, int_Top)
                int_Left += 47
            Next i
            int_Width = 45
            int_Height = 33

            int_Left = 4
            int_Top = 154
            ' Twenty keys go five per row. After the fifth key, left becomes 239, which passes
            ' 237, so the next key starts again at 4 and 35 pixels lower. This gives rows at tops
            ' 154, 189, 224 and 259.
            For i As Integer = 21 To 40
                If int_Left > 237 Then
                    int_Left = 4
                    int_Top += 35
                End If
                pbtn(i).Visible = True
                ' arr_String indexes 0 to 19 map to keys 21 to 40, so the array needs at least
                ' twenty labels.
                pbtn(i).Text = arr_String(i - 21)
                pbtn(i).Bounds = New Rectangle(int_Left, int_Top, int_Width, int_Height)
                pbtn(i).ForeColor = Color.Black
                pbtn(i).BackgroundImage = Copy(bitmap1, int_Left, int_Top)
                pbtn(i).PressedImage = Copy(cpybitmap1, int_Left, int_Top)
                int_Left += 47
            Next i
            int_Height = 26
            int_Width = 73

            int_Left = 164
            int_Top = 43
            pbtn(41).Visible = True
            pbtn(41).Text = "MENU"
            pbtn(41).Bounds = New Rectangle(int_Left, int_Top, int_Width, int_Height)
            pbtn(41).ForeColor = Color.Black
            pbtn(41).BackgroundImage = Copy(bitmap1, int_Left, int_Top)
            pbtn(41).PressedImage = Copy(cpybitmap1, int_Left, int_Top)
            txtVal.Width = 236
            ' bool_Ptrt must be set before the two Set_Location calls below, because both choose
            ' their portrait positions from it.
            bool_Ptrt = True

            bool_Potrait = True
            Apply_FormStyle()
            Set_Location_Menu()
            Set_location_K()

        Catch ex As Exception

        End Try
    End Sub
    Public Sub Apply_FormStyle()
        If Curr_Skin = 0 Then
            Me.BackColor = Color.FromArgb(82, 118, 135)
        ElseIf Curr_Skin = 1 Then
            Me.BackColor = Color.FromArgb(128, 128, 128)
        End If
    End Sub
    ''' <summary>
    ''' Builds the landscape keypad the same way as Potrait, with shorter top keys. Keys 12 and 13
    ''' are hidden, 14 and 15 sit side by side at the upper right, the MID row and main grid move
    ''' up, and MENU sits above keys 14 and 15. Exceptions are swallowed as in Potrait.
    ''' </summary>
    Public Sub Landscape()
        Try
            Dim bitmap1 As Bitmap
            Dim cpybitmap1 As Bitmap
            If Curr_Skin = 0 Then
                bitmap1 = New Bitmap(AppPath() & "/LandScape_Normal.gif")
                cpybitmap1 = New Bitmap(AppPath() & "/LandScape_Pressed.gif")
            ElseIf Curr_Skin = 1 Then
                bitmap1 = New Bitmap(AppPath() & "/LandScape_Normal1.gif")
                cpybitmap1 = New Bitmap(AppPath() & "/LandScape_Pressed1.gif")
            End If

            Dim int_Left As Integer
            Dim int_Top As Integer
            Dim str_name As String

            ' Height 20 here sizes both the bounds and the Copy slices of keys 14 and 15. It is
            ' reset to 26 before the MID row.
            int_Height = 20
            int_Width = 38

            str_name = "OTH"

            pbtn(12).Visible = False
            pbtn(13).Visible = False

            ' The fixed coordinates are passed both to Bounds and to Copy, so the slice matches
            ' the key's place on the landscape image.
            pbtn(14).Visible = True
            pbtn(14).Text = str_name & "14"
            pbtn(14).Bounds = New Rectangle(240, 22, int_Width, int_Height)
            pbtn(14).ForeColor = Color.Black
            pbtn(14).BackgroundImage = Copy(bitmap1, 240, 22)
            pbtn(14).PressedImage = Copy(cpybitmap1, 240, 22)

            pbtn(15).Visible = True
            pbtn(15).Text = str_name & "15"
            pbtn(15).Bounds = New Rectangle(280, 22, int_Width, int_Height)
            pbtn(15).ForeColor = Color.Black
            pbtn(15).BackgroundImage = Copy(bitmap1, 280, 22)
            pbtn(15).PressedImage = Copy(cpybitmap1, 280, 22)

            int_Height = 26
            int_Width = 45

            int_Left = 4
            int_Top = 45
            str_name = "MID"
            For i As Integer = 16 To 20
                pbtn(i).Visible = True
                pbtn(i).Text = str_name & CStr(i)
                pbtn(i).Bounds = New Rectangle(int_Left, int_Top, int_Width, int_Height)
                pbtn(i).ForeColor = Color.Black
                pbtn(i).BackgroundImage = Copy(bitmap1, int_Left, int_Top)
                pbtn(i).PressedImage = Copy(cpybitmap1, int_Left, int_Top)
                ' Refresh repaints each key at once with its new image; Potrait does not do this.
                pbtn(i).Refresh()
                int_Left += 47
            Next i
            int_Width = 45
            int_Height = 33

            int_Left = 4
            int_Top = 74
            ' Uses the same five-per-row wrap as portrait but starts at top 74, so rows land at
            ' 74, 109, 144 and 179.
            For i As Integer = 21 To 40
                If int_Left > 237 Then
                    int_Left = 4
                    int_Top += 35
                End If
                pbtn(i).Visible = True
                pbtn(i).Text = arr_String(i - 21)
                pbtn(i).Bounds = New Rectangle(int_Left, int_Top, int_Width, int_Height)
                pbtn(i).ForeColor = Color.Black
                pbtn(i).BackgroundImage = Copy(bitmap1, int_Left, int_Top)
                pbtn(i).PressedImage = Copy(cpybitmap1, int_Left, int_Top)
                pbtn(i).Refresh()
                int_Left += 47
            Next i
            int_Height = 20
            ' With int_Height still 20 from the line above, MENU gets a 78 by 20 slice taken from
            ' the top edge of the landscape image.
            int_Left = 240 : int_Top = 1 : int_Width = 78 'Menu
            pbtn(41).Visible = True
            pbtn(41).Text = "MENU"
            pbtn(41).Bounds = New Rectangle(int_Left, int_Top, int_Width, int_Height)
            pbtn(41).ForeColor = Color.Black
            pbtn(41).BackgroundImage = Copy(bitmap1, int_Left, int_Top)
            pbtn(41).PressedImage = Copy(cpybitmap1, int_Left, int_Top)

            txtVal.Width = 236

            ' Set_Location_Menu and Set_location_K read this False value to pick their landscape
            ' positions.
            bool_Ptrt = False
            bool_LandScape = True
            Apply_FormStyle()
            Set_Location_Menu()
            Set_location_K()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns a new int_Width by int_Height bitmap holding the part of srcBitmap whose top-left
    ''' corner is at Top_X, Top_Y. For example, with width 45 and height 33, a call at 51, 154
    ''' copies pixels 51 to 95 across and 154 to 186 down. If drawing fails, the exception is
    ''' swallowed and the function returns Nothing.
    ''' </summary>
    Public Function Copy(ByVal srcBitmap As Bitmap, ByVal Top_X As Integer, ByVal Top_Y As Integer) As Bitmap
        Try
            Dim sRect As Rectangle = New Rectangle(Top_X, Top_Y, int_Width, int_Height)
            Dim destBitmap As Bitmap = New Bitmap(int_Width, int_Height)
            Dim tempGraphics As Graphics = Graphics.FromImage(destBitmap)
            ' DrawImage with a pixel source rectangle copies just that region to the destination
            ' origin at its original size.
            tempGraphics.DrawImage(srcBitmap, 0, 0, sRect, GraphicsUnit.Pixel)
            Return destBitmap
        Catch ex As Exception
        End Try
    End Function
#Region "Button Click"

    'button clear

    Private Sub Clear_Click()
        Try
            ' Category 7 clears only the From and To fields. Category 6 resets the tip inputs,
            ' puts back the TIP( prefix and recomputes through Show_Tip. Every other category
            ' clears the expression, the answer label and the tip text, and hides the tip picture.
            If Category = 7 Then
                txt_From.Text = "" : txt_To.Text = ""

            ElseIf Category = 6 Then
                txt_Percent.Text = "" : txt_Person.Text = ""
                ' Text is emptied before SelectedText inserts, so the box ends up holding exactly
                ' TIP( with the caret after it.
                txtVal.Text = "" : txtVal.SelectedText = "TIP(" : Show_Tip()
            Else
                txtVal.Text = "" : lbl_Answer.Text = "" : str_Tip = "" : Pic_TipTxt.Visible = False

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Acts as backspace on txtVal. With the caret past the start, it removes the character before
    ''' the caret; with the caret at the start, it removes the first character instead. An empty box
    ''' does nothing, and Show_Tip runs after each removal.
    ''' </summary>
    Private Sub Delete_Click()
        Try
            If Len(txtVal.Text) > 0 Then
                ' In category 6, when the last remaining character is about to go, the person,
                ' percent and tip values are cleared too, so the tip fields do not outlive the
                ' expression.
                If Len(txtVal.Text) = 1 Then
                    If Category = 6 Then
                        txt_Person.Text = ""
                        txt_Percent.Text = ""
                        str_Tip = ""
                    End If
                End If

                If txtVal.SelectionStart > 0 Then
                    txtVal.Select(txtVal.SelectionStart - 1, 1)
                    txtVal.SelectedText = ""
                Else
                    If txtVal.Text.Length > 0 Then
                        ' With the caret at 0, this selects the character after it, making the key
                        ' a forward delete in that one position.
                        txtVal.Select(txtVal.SelectionStart, 1)
                        txtVal.SelectedText = ""
                    End If
                End If
                Show_Tip()
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Evaluates first with EqualTo_Click, then divides what txtVal holds by 100, so 50 becomes
    ''' 0.5. If the box does not hold a number, CDbl throws and the text stays as EqualTo_Click left
    ''' it.
    ''' </summary>
    Private Sub Percent_Click()
        Try
            EqualTo_Click()
            txtVal.Text = CDbl(txtVal.Text) / 100
            ' Moves the caret to the end, so further keys append to the result.
            txtVal.Select(txtVal.Text.Length, 0)
        Catch EX As Exception

        End Try
    End Sub

    'button Memory
    Private Sub MemoryCancel_Click()
        ' An empty string is non-numeric, which Memoryplus treats as zero.
        Try
            strmem = ""
        Catch EX As Exception

        End Try
    End Sub
    Private Sub Memoryplus_Click()
        Try
            ' Memory add is off for categories 7, 6 and 13. It runs only when lbl_Answer is
            ' numeric from its fourth character on, which skips the label's first three
            ' characters.
            If Category <> 7 And Category <> 6 And Category <> 13 Then
                If IsNumeric(Mid(lbl_Answer.Text, 4)) = True Then
                    ' Empty or non-numeric memory starts from 0. After a clear, adding an answer
                    ' of 5 leaves strmem as 5, and a second add of 2.5 makes it 7.5.
                    If IsNumeric(strmem) = False Then
                        strmem = "0"
                    End If
                    strmem = CDbl(strmem) + CDbl(answer)
                End If
            End If
        Catch EX As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Inserts the stored memory text at the caret, replacing any selection. In categories 7 and 6
    ''' the key does nothing.
    ''' </summary>
    Private Sub MemoryRecall_Click()
        Try
            If Category <> 7 And Category <> 6 Then
                txtVal.Focus()
                txtVal.SelectedText = strmem
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Overwrites memory with answer under the same numeric label check as Memoryplus, but does not
    ''' exclude category 13.
    ''' </summary>
    Private Sub MemorySet_Click()
        Try
            If Category <> 7 And Category <> 6 Then
                If IsNumeric(Mid(lbl_Answer.Text, 4)) = True Then
                    strmem = answer
                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Returns NUM! computed in Decimal by multiplying NUM, NUM-1 and so on down to 1, so 5 gives
    ''' 120. The function declares no return type, so callers receive an Object.
    ''' </summary>
    Public Function fact(ByVal NUM As Long)
        Dim intResult As Decimal
        Try
            ' Both limit branches write a message to txtVal and return NUM unchanged. Zero takes
            ' the product below and gives 1, and 25! still fits the Decimal product.
            If NUM < 0 Then
                txtVal.Text = "Illegal Negative Factorial"
                Return NUM
            ElseIf NUM > 25 Then
                txtVal.Text = "value too large"
                Return NUM
            Else
                intResult = 1
                Do While (NUM > 0)
                    intResult *= NUM
                    NUM -= 1
                Loop
                Return intResult
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the remainder of pre divided by nex, truncated toward zero, so its sign follows pre.
    ''' For -7 and 3: -7/3 is -2.33, Fix gives -2, and -7 - (-6) = -1. A zero nex makes the Double
    ''' quotient infinite or NaN, CLng throws, and the swallowed exception leaves the result
    ''' Nothing.
    ''' </summary>
    Public Function Modulus(ByVal pre As Long, ByVal nex As Long)
        Try
            Modulus = pre - CLng(Fix(pre / nex)) * nex
        Catch ex As Exception
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Counts each ( and ) among the first ExpLen characters of txtVal. When the totals differ, it
    ''' replaces the text with Invalid Input, sets one error flag and refocuses the box. Only totals
    ''' are compared, so )( passes, while (2+3 counts 1 and 0 and sets CloseBracketError.
    ''' </summary>
    Private Sub BracketChecker()
        Dim ExpArr() As String = New String(100) {}
        Try
            Dim i As Integer
            Dim j As Integer

            ' OpenBracketsNo and CloseBracketsNo are fields that are added to here, not reset. The
            ' caller must zero them before each check, or earlier counts carry over.
            For i = 1 To ExpLen
                If Mid(txtVal.Text, i, 1) = "(" Then OpenBracketsNo += 1

            Next i


            For i = 1 To ExpLen
                If Mid(txtVal.Text, i, 1) = ")" Then CloseBracketsNo += 1

            Next i


            i = 1
            j = 0
            Do While i <= ExpLen
                ExpArr(j) = Mid(txtVal.Text, i, 1)
                i += 1
                'get the next character
                j += 1
            Loop

            ' More ( than ) means a closing bracket is missing, hence CloseBracketError; the
            ' reverse test below sets OpenBracketError. The two tests exclude each other, so at
            ' most one flag is set per call.
            If OpenBracketsNo > CloseBracketsNo Then

                txtVal.Text = "Invalid Input"
                CloseBracketError = True
                txt_focus()
                Exit Sub
            End If
            If CloseBracketsNo > OpenBracketsNo Then
                txtVal.Text = "Invalid Input"
                OpenBracketError = True
                txt_focus()
                Exit Sub
            End If

        Catch EX As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Hides Panel3, Panel_Unit, Panel4, the statistics, input and tip panels and the matrix list.
    ''' Panel_Unit is checked for Nothing first, and pnl_MatrixResult is touched only once
    ''' bool_Intialize is set.
    ''' </summary>
    Private Sub Set_Location1()
        Panel3.Visible = False
        If Not (Panel_Unit Is Nothing) Then Panel_Unit.Visible = False
        Panel4.Visible = False
        PnlStatistics.Visible = False
        PanelInput.Visible = False
        Pnl_Tip.Visible = False
        lst_Matrix.Visible = False
        If bool_Intialize Then
            pnl_MatrixResult.Visible = False
        End If
    End Sub
#Region "Set Predifine Location"
    ''' <summary>
    ''' Clears cbConstant before filling it, because Set_location_K calls this on every layout
    ''' change and the eleven names would otherwise be added again.
    ''' </summary>
    Private Sub add_Data()
        cbConstant.Items.Clear()
        cbConstant.Items.Add("Atomic Mass")
        cbConstant.Items.Add("Avogadro Constant")
        cbConstant.Items.Add("Boltzman Constant")
        cbConstant.Items.Add("e")
        cbConstant.Items.Add("Electron Mass")
        cbConstant.Items.Add("Eulers Constant")
        cbConstant.Items.Add("Faraday Constant")
        cbConstant.Items.Add("PI")
        cbConstant.Items.Add("Golden Ratio")
        cbConstant.Items.Add("Planck Constant")
        cbConstant.Items.Add("Pythagoras Constant")
    End Sub
    ''' <summary>
    ''' For Device_Type 1, places Panel4 at the main key grid's top: 154 in portrait and 74 in
    ''' landscape, as Potrait and Landscape lay them out. cbConstant gets the panel's height.
    ''' Device_Type 2 uses one fixed spot, and other device types leave the panel where it was.
    ''' </summary>
    Private Sub Set_location_K()
        Call add_Data()
        Select Case Device_Type
            Case 1
                If bool_Ptrt = True Then
                    Panel4.Top = 154
                    Panel4.Left = 4
                    Panel4.Height = 142
                    cbConstant.Height = Panel4.Height
                Else
                    Panel4.Top = 74
                    Panel4.Left = 4
                    Panel4.Height = 128
                    cbConstant.Height = Panel4.Height
                End If
            Case 2
                Panel4.Top = 144
                Panel4.Left = 4
                Panel4.Height = 86
                cbConstant.Height = Panel4.Height

        End Select
    End Sub
    ''' <summary>
    ''' Puts Panel_Menu by the MENU key. On Device_Type 1 its top is 43 in portrait and 1 in
    ''' landscape, matching the MENU bounds set by Potrait and Landscape; Device_Type 2 uses a fixed
    ''' spot.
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
    ''' Shows Panel3 and lays out the property, From and To labels, fields, lists and unit buttons
    ''' for Device_Type 1 in either orientation, or for Device_Type 2. It then hides the statistics,
    ''' input and tip panels and brings Panel3 to the front. Only Unitbtn 0, 1, 2 and 6 are moved
    ''' here.
    ''' </summary>
    Private Sub Set_Location_Convert_I()
        Dim rect As Rectangle
        Try
            Select Case Device_Type
                Case 1
                    If bool_Ptrt = True Then
                        Panel3.Visible = True
                        Panel_Unit.Visible = False
                        Panel3.Top = 0
                        Panel3.Left = 0
                        Panel3.Height = 152
                        Panel3.Width = 240
                        ' Each list top is taken from lbl_Property or txt_From as it stands at
                        ' this point, 27 pixels below it.
                        lst_Prop.Top = Me.lbl_Property.Top + 27
                        lst_Prop.Height = 260
                        lst_Prop.Width = 234
                        lst_From_To.Top = Me.txt_From.Top + 27
                        lst_From_To.Height = 172
                        lst_From_To.Width = 234
                        '.................Unit Buttun Sitting
                        Unitbtn(0).Top = 2
                        ' Unit buttons 0, 1 and 2 stack at left 204 beside the property, From and
                        ' To rows, whose labels sit at tops 3, 35 and 77 below.
                        Unitbtn(0).Left = 204
                        Unitbtn(1).Top = 33
                        Unitbtn(1).Left = 204
                        Unitbtn(2).Top = 75
                        Unitbtn(2).Left = 204

                        Unitbtn(6).Top = 117
                        Unitbtn(6).Left = 163
                        'Lable Setting
                        lbl_Property.Top = 3
                        lbl_Property.Left = 5
                        lbl_Property.Width = 196
                        lbl_From.Top = 35
                        lbl_From.Left = 5
                        lbl_From.Width = 196
                        lbl_To.Top = 77
                        lbl_To.Left = 5
                        lbl_To.Width = 196
                        txt_From.Top = 52
                        txt_From.Left = 4
                        txt_From.Width = 198
                        txt_To.Top = 94
                        txt_To.Left = 4
                        txt_To.Width = 198

                    Else
                        ' In landscape, Panel3 becomes a 320 by 72 strip, and Panel_Unit is shown
                        ' below it at 238, 72, sized 78 by 140 in Panel3's colour. The From and To
                        ' fields sit side by side instead of stacked.
                        Panel3.Visible = True
                        Panel_Unit.Visible = True
                        Panel3.Top = 0
                        Panel3.Left = 0
                        Panel3.Height = 72
                        Panel3.Width = 320
                        lst_Prop.Top = Me.lbl_Property.Top + 27
                        lst_Prop.Height = 180
                        lst_Prop.Width = 234
                        lst_From_To.Top = Me.txt_From.Top + 27
                        lst_From_To.Height = 130
                        lst_From_To.Width = 234


                        '.................Unit Buttun Sitting
                        rect = New Rectangle(238, 72, 78, 140)
                        Panel_Unit.Bounds = rect

                        Panel_Unit.BackColor = Panel3.BackColor
                        Unitbtn(0).Top = 1
                        Unitbtn(0).Left = 209
                        Unitbtn(1).Top = 31
                        Unitbtn(1).Left = 127
                        Unitbtn(2).Top = 31
                        Unitbtn(2).Left = 285
                        Unitbtn(6).Top = 1
                        Unitbtn(6).Left = 245
                        'Lable Setting
                        lbl_Property.Top = 2
                        lbl_Property.Left = 5
                        lbl_Property.Width = 201
                        lbl_From.Top = 33
                        lbl_From.Left = 5
                        lbl_From.Width = 120
                        lbl_To.Top = 33
                        lbl_To.Left = 163
                        lbl_To.Width = 120

                        txt_From.Top = 50
                        txt_From.Left = 4
                        txt_From.Width = 122
                        txt_To.Top = 50
                        txt_To.Left = 162
                        txt_To.Width = 122
                    End If
                Case 2
                    ' Device_Type 2 repeats the Device_Type 1 portrait positions, but with Panel3
                    ' 144 high and shorter lists, and Panel3's width left unchanged.
                    Panel3.Visible = True
                    Panel_Unit.Visible = False
                    Panel3.Top = 0
                    Panel3.Left = 0
                    Panel3.Height = 144
                    lst_Prop.Top = Me.lbl_Property.Top + 27
                    lst_Prop.Height = 200
                    lst_Prop.Width = 234
                    lst_From_To.Top = Me.txt_From.Top + 27
                    lst_From_To.Height = 120
                    lst_From_To.Width = 234
                    '.................Unit Buttun Sitting
                    Unitbtn(0).Top = 2
                    Unitbtn(0).Left = 204
                    Unitbtn(1).Top = 33
                    Unitbtn(1).Left = 204
                    Unitbtn(2).Top = 75
                    Unitbtn(2).Left = 204

                    Unitbtn(6).Top = 117
                    Unitbtn(6).Left = 163
                    'Lable Setting
                    lbl_Property.Top = 3
                    lbl_Property.Left = 5
                    lbl_Property.Width = 196
                    lbl_From.Top = 35
                    lbl_From.Left = 5
                    lbl_From.Width = 196
                    lbl_To.Top = 77
                    lbl_To.Left = 5
                    lbl_To.Width = 196
                    txt_From.Top = 52
                    txt_From.Left = 4
                    txt_From.Width = 198
                    txt_To.Top = 94
                    txt_To.Left = 4
                    txt_To.Width = 198
            End Select
            PnlStatistics.Visible = False
            PanelInput.Visible = False
            Pnl_Tip.Visible = False
            ' pbtn(17) is sent behind and Panel3 brought to the front so the panel covers the keys
            ' it overlaps. Refresh then repaints the form at once.
            pbtn(17).SendToBack()
            Panel3.BringToFront()
            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Category 4 also hides the statistics and input panels. Every category hides Panel3,
    ''' Panel_Unit when it exists, Panel4, the tip panel and both matrix controls.
    ''' </summary>
    Private Sub Set_Location_Stats_Finance_Matrix()
        If Category = 4 Then
            PnlStatistics.Visible = False
            PanelInput.Visible = False
        End If
        Panel3.Visible = False
        If Not (Panel_Unit Is Nothing) Then Panel_Unit.Visible = False
        Panel4.Visible = False
        Pnl_Tip.Visible = False
        lst_Matrix.Visible = False
        pnl_MatrixResult.Visible = False
    End Sub
#End Region
End Class
