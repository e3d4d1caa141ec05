' Implements the calculator form's unit-converter mode and the constant picker that feeds its
' input boxes. mnu_UnitConverter_Click builds the converter controls once through
' Create_UnitConverter and fills the property list from an embedded resource. Picking a property
' runs Populate_From_To, which loads that property's units and their factor strings into the
' shared unit list. Picking a unit stores its parsed factor in Factor(0) or Factor(1), as
' str_UnitClicked directs, and typing in either box converts into the other through calc and
' Calculate_Value. The flags bool_lstFromToChanged, bool_set and txtchange stop handlers from
' reacting to changes the code itself makes.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports System.IO
Imports DotNetMatrix
Imports C1.Win.C1FlexGrid
Imports System.ComponentModel.Component
Imports System.Windows.Forms.DataGrid
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic

Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows statistics buttons 0 to 3 and hides 16 to 21, leaving elements 4 to 15 as they are.
    ''' Only C1FlexGrid1 stays visible, and both grid-side pictures are hidden.
    ''' </summary>
    Public Sub Hide_Matrix_Button()
        For int_Counter As Integer = 0 To 3
            Statsbtn(int_Counter).Visible = True
        Next
        For int_Counter As Integer = 16 To 21
            Statsbtn(int_Counter).Visible = False
        Next
        C1FlexGrid1.Visible = True
        C1FlexGrid2.Visible = False
        C1FlexGrid3.Visible = False
        Pic_GridLeft.Visible = False
        Pic_GridRight.Visible = False
    End Sub

    ''' <summary>
    ''' One handler serves all ten unit keys and tells them apart by the Text that
    ''' Create_UnitConverter gives them, "Unitbtn_0" to "Unitbtn_9", so renaming a key's Text breaks
    ''' its routing. Any exception is swallowed.
    ''' </summary>
    Private Sub Unit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try 'Unit function handle here
            Call sound_play()
            ' Create_Panel is called whenever bool_MenuPnl is False.
            If bool_MenuPnl = False Then Call Create_Panel()

            Dim UnitButtonPressed As PictureButton
            UnitButtonPressed = CType(sender, PictureButton)

            Select Case UnitButtonPressed.Text
                ' Key 0 toggles the property list. Every key except 6 does nothing while
                ' Panel_Menu is open.
                Case "Unitbtn_0"
                    If Not Panel_Menu.Visible Then
                        Panel4.Visible = False
                        Panel3.BringToFront()
                        If lst_Prop.Visible = False Then
                            lst_Prop.Visible = True
                            ' The list is placed 27 pixels below the property label, and the unit
                            ' list is hidden so the two lists never overlap.
                            lst_Prop.Top = lbl_Property.Top + 27
                            lst_Prop.BringToFront()
                            lst_From_To.Visible = False
                        Else
                            lst_Prop.Visible = False
                        End If
                    End If
                ' Keys 1 and 2 open the same unit list for the From or To box. str_UnitClicked
                ' records which box it is for, so lst_From_To_SelectedIndexChanged knows which
                ' factor the chosen unit sets.
                Case "Unitbtn_1"
                    If Not Panel_Menu.Visible Then
                        Panel4.Visible = False
                        Panel3.BringToFront()
                        txt_From.Focus()
                        If lst_From_To.Visible = False Then
                            str_UnitClicked = "From_Unit"
                            lst_From_To.Visible = True
                            lst_From_To.Top = txt_From.Top + 23
                            lst_From_To.BringToFront()
                            If lbl_From.Text <> "" Then
                                ' Setting Text preselects the box's current unit in the list. The
                                ' flag makes the list's SelectedIndexChanged handler return at
                                ' once, so this preselection is not taken as a user choice.
                                bool_lstFromToChanged = True
                                lst_From_To.Text = lbl_From.Text.Trim
                                bool_lstFromToChanged = False
                            End If
                        Else
                            ' Pressing the key again while the list is open closes it and clears
                            ' the target, so a later selection sets neither factor.
                            str_UnitClicked = ""
                            lst_From_To.Visible = False
                        End If
                    End If
                Case "Unitbtn_2"
                    If Not Panel_Menu.Visible Then
                        Panel4.Visible = False
                        Panel3.BringToFront()
                        txt_To.Focus()
                        If lst_From_To.Visible = False Then
                            str_UnitClicked = "To_Unit"
                            lst_From_To.Visible = True
                            lst_From_To.Top = txt_To.Top + 23
                            lst_From_To.BringToFront()
                            If lbl_To.Text <> "" Then
                                bool_lstFromToChanged = True
                                lst_From_To.Text = lbl_To.Text.Trim
                                bool_lstFromToChanged = False
                            End If
                        Else
                            str_UnitClicked = ""
                            lst_From_To.Visible = False
                        End If
                    End If
                ' Keys 3 and 7 insert Exponent's result at the caret of the focused box, or of
                ' txt_From when neither box has focus. Keys 7 to 9 on Panel_Unit behave exactly
                ' like keys 3 to 5.
                Case "Unitbtn_3", "Unitbtn_7"
                    If Not Panel_Menu.Visible Then
                        If txt_From.Focused Then
                            txt_From.SelectedText = Exponent(txt_From.Text)
                        ElseIf txt_To.Focused Then
                            txt_To.SelectedText = Exponent(txt_To.Text)
                        Else
                            txt_From.SelectedText = Exponent(txt_From.Text)
                        End If
                    End If
                ' Keys 4 and 8 toggle Panel4. On closing, focus goes back to txt_From unless a box
                ' already has it. On opening, Set_location_K positions the panel before it is
                ' shown.
                Case "Unitbtn_4", "Unitbtn_8"
                    If Not Panel_Menu.Visible Then
                        If Panel4.Visible Then
                            If txt_From.Focused = False And txt_To.Focused = False Then txt_From.Focus()
                            Panel4.Visible = False
                        Else
                            If Panel4.Visible = False Then
                                Call Set_location_K()
                                Panel4.Visible = True
                                Panel4.BringToFront()
                            End If
                        End If
                    End If
                ' Keys 5 and 9 remove one character through Delete_Unit.
                Case "Unitbtn_5", "Unitbtn_9"
                    If Not Panel_Menu.Visible Then
                        Delete_Unit()
                    End If
                ' Key 6 is the only key that works while the menu is open, because it is the key
                ' that toggles Panel_Menu. Load_buttons runs whenever bool_Menu is False.
                Case "Unitbtn_6"
                    If bool_Menu = False Then Call Load_buttons()
                    If Not Panel_Menu.Visible Then
                        Panel4.Visible = False
                        Panel_Menu.Visible = True
                        Call Set_Location_Menu()
                        Panel_Menu.BringToFront()
                    Else
                        Panel_Menu.Visible = False
                    End If
                    Panel_Menu.BringToFront()
            End Select
        Catch err As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches the form to category 7. Only the first call, guarded by bool_Unit, builds the
    ''' controls and the property list; every call lays them out through Set_Location_Convert_I.
    ''' </summary>
    Private Sub mnu_UnitConverter_Click()
        Try
            Category = 7
            If bool_Unit = False Then
                Call Create_UnitConverter()
                Call Populate_Property()

                lst_Prop.Visible = False
                ' bool_Loaded is raised only after Populate_Property has bound lst_Prop. Binding
                ' raises SelectedIndexChanged, and lst_Prop_SelectedIndexChanged ignores it while
                ' bool_Loaded is False, unless it was already True.
                bool_Loaded = True
                ' Only skins 0 and 1 have a colour here; any other value leaves Panel3's colour
                ' unchanged.
                If Curr_Skin = 0 Then
                    Panel3.BackColor = Color.FromArgb(82, 118, 135)
                ElseIf Curr_Skin = 1 Then
                    Panel3.BackColor = Color.FromArgb(128, 128, 128)
                End If
            End If
            Call Set_Location_Convert_I()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Acts as backspace on txt_From when it has focus, and otherwise on txt_To, even when neither
    ''' box is focused. It removes the character before the caret, or the one after it when the
    ''' caret is at the start. For example, "125" with the caret at 3 selects index 2 and leaves
    ''' "12".
    ''' </summary>
    Public Sub Delete_Unit()
        If txt_From.Focused Then
            ' With one character left, both boxes are emptied, because the other box was computed
            ' from that character. The Len > 0 test below then fails, and the empty text makes
            ' calc return True, so no conversion follows.
            If Len(txt_From.Text) = 1 Then
                txt_From.Text = ""
                txt_To.Text = ""
            End If
            If Len(txt_From.Text) > 0 Then
                If txt_From.SelectionStart > 0 Then
                    txt_From.Select(txt_From.SelectionStart - 1, 1)
                    txt_From.SelectedText = ""
                ElseIf txt_From.Text.Length > 0 Then
                    txt_From.Select(txt_From.SelectionStart, 1)
                    txt_From.SelectedText = ""
                End If
            End If
        Else
            If Len(txt_To.Text) = 1 Then
                txt_From.Text = ""
                txt_To.Text = ""
            End If
            If Len(txt_To.Text) > 0 Then
                If txt_To.SelectionStart > 0 Then
                    txt_To.Select(txt_To.SelectionStart - 1, 1)
                    txt_To.SelectedText = ""
                ElseIf txt_To.Text.Length > 0 Then
                    txt_To.Select(txt_To.SelectionStart, 1)
                    txt_To.SelectedText = ""
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds Panel_Unit, both list boxes and the ten unit keys, then raises bool_Unit so that
    ''' mnu_UnitConverter_Click does not build them again. Keys 0 to 6 go on Panel3; keys 7 to 9 go
    ''' on Panel_Unit, which starts hidden.
    ''' </summary>
    Public Sub Create_UnitConverter()
        'Create_Unit_Convert
        Panel3.Visible = True
        Panel3.BringToFront()
        ' Panel_Unit and both lists start with the same bounds. Unit_Click later moves each list
        ' by setting its Top when it opens.
        Panel_Unit = New Panel()
        With Panel_Unit
            .Bounds = New Rectangle(4, 43, 230, 200)
        End With
        Me.Controls.Add(Panel_Unit)

        lst_Prop = New ListBox()
        With lst_Prop
            .Bounds = New Rectangle(4, 43, 230, 200)
        End With
        Me.Controls.Add(lst_Prop)

        lst_From_To = New ListBox()
        With lst_From_To
            .Bounds = New Rectangle(4, 43, 230, 200)
        End With
        Me.Controls.Add(lst_From_To)

        Dim int_Counter As Integer = 0

        ' Key images are cut with Copy from a skin sheet, at an offset given per key. Skins 0 and
        ' 1 each have their own files under AppPath.
        Dim btn_Normal, btn_Pressed As Bitmap
        If Curr_Skin = 0 Then
            btn_Normal = New Bitmap(AppPath() & "/Function.gif")
            btn_Pressed = New Bitmap(AppPath() & "/FunctionPressed.gif")
        ElseIf Curr_Skin = 1 Then
            btn_Normal = New Bitmap(AppPath() & "/Function1.gif")
            btn_Pressed = New Bitmap(AppPath() & "/FunctionPressed1.gif")
        End If

        ' Ten elements, 0 to 9, matching the key names that Unit_Click switches on.
        ReDim Unitbtn(9)
        For int_Counter = 0 To 6
            Unitbtn(int_Counter) = New PictureButton()
            Panel3.Controls.Add(Unitbtn(int_Counter))
            ' Every key gets the same handler; the Text set below tells it which key was pressed.
            AddHandler Unitbtn(int_Counter).Click, New System.EventHandler(AddressOf Unit_Click)
        Next
        For int_Counter = 7 To 9
            Unitbtn(int_Counter) = New PictureButton()
            Panel_Unit.Controls.Add(Unitbtn(int_Counter))
            AddHandler Unitbtn(int_Counter).Click, New System.EventHandler(AddressOf Unit_Click)
        Next
        ' int_Width and int_Height are reset before each group of keys with the same size: 33x28
        ' for key 0, 33x41 for keys 1 and 2, 45x26 for keys 3 to 5 and 7 to 9, and 73x26 for key
        ' 6.
        int_Height = 28
        int_Width = 33

        Dim Temp_int As Integer = 2
        Dim Temp_Int2 As Integer = 565
        Dim Temp_Str As String = "Unitbtn_"

        Unitbtn(0).Visible = True
        Unitbtn(0).Text = Temp_Str & "0"
        Unitbtn(0).Bounds = New Rectangle(205, 1, int_Width, int_Height)
        Unitbtn(0).ForeColor = Color.Black
        Unitbtn(0).BackgroundImage = Copy(btn_Normal, 197, 457)
        Unitbtn(0).PressedImage = Copy(btn_Pressed, 197, 457)

        int_Height = 41
        int_Width = 33

        Unitbtn(1).Visible = True
        Unitbtn(1).Text = Temp_Str & "1"
        Unitbtn(1).Bounds = New Rectangle(205, 28, int_Width, int_Height)
        Unitbtn(1).ForeColor = Color.Black
        Unitbtn(1).BackgroundImage = Copy(btn_Normal, 163, 444)
        Unitbtn(1).PressedImage = Copy(btn_Pressed, 163, 444)

        Unitbtn(2).Visible = True
        Unitbtn(2).Text = Temp_Str & "2"
        Unitbtn(2).Bounds = New Rectangle(205, 70, int_Width, int_Height)
        Unitbtn(2).ForeColor = Color.Black
        Unitbtn(2).BackgroundImage = Copy(btn_Normal, 163, 444)
        Unitbtn(2).PressedImage = Copy(btn_Pressed, 163, 444)
        ' The function-key sheets are disposed once keys 0 to 2 have their images, and the
        ' portrait sheets are loaded for keys 3 to 9.
        If btn_Normal IsNot Nothing Then btn_Normal.Dispose()
        If btn_Pressed IsNot Nothing Then btn_Pressed.Dispose()
        If Curr_Skin = 0 Then
            btn_Normal = New Bitmap(AppPath() & "/MxCalc_Potrait.gif")
            btn_Pressed = New Bitmap(AppPath() & "/MxCalc_PotraitPressed.gif")
        ElseIf Curr_Skin = 1 Then
            btn_Normal = New Bitmap(AppPath() & "/MxCalc_Potrait1.gif")
            btn_Pressed = New Bitmap(AppPath() & "/MxCalc_PotraitPressed1.gif")
        End If
        int_Height = 26
        int_Width = 45

        Unitbtn(3).Visible = True
        Unitbtn(3).Text = Temp_Str & "3"
        Unitbtn(3).Bounds = New Rectangle(4, 117, int_Width, int_Height)
        Unitbtn(3).ForeColor = Color.Black
        Unitbtn(3).BackgroundImage = Copy(btn_Normal, 4, 125)
        Unitbtn(3).PressedImage = Copy(btn_Pressed, 4, 125)

        Unitbtn(4).Visible = True
        Unitbtn(4).Text = Temp_Str & "4"
        Unitbtn(4).Bounds = New Rectangle(57, 117, int_Width, int_Height)
        Unitbtn(4).ForeColor = Color.Black
        Unitbtn(4).BackgroundImage = Copy(btn_Normal, 51, 125)
        Unitbtn(4).PressedImage = Copy(btn_Pressed, 51, 125)

        Unitbtn(5).Visible = True
        Unitbtn(5).Text = Temp_Str & "5"
        Unitbtn(5).Bounds = New Rectangle(110, 117, int_Width, int_Height)
        Unitbtn(5).ForeColor = Color.Black
        Unitbtn(5).BackgroundImage = Copy(btn_Normal, 192, 125)
        Unitbtn(5).PressedImage = Copy(btn_Pressed, 192, 125)

        int_Height = 26
        int_Width = 73

        Unitbtn(6).Visible = True
        Unitbtn(6).Text = Temp_Str & "6"
        Unitbtn(6).Bounds = New Rectangle(163, 117, int_Width, int_Height)
        Unitbtn(6).ForeColor = Color.Black
        Unitbtn(6).BackgroundImage = Copy(btn_Normal, 164, 43)
        Unitbtn(6).PressedImage = Copy(btn_Pressed, 164, 43)

        int_Height = 26
        int_Width = 45

        Unitbtn(7).Visible = True
        Unitbtn(7).Text = Temp_Str & "7"
        Unitbtn(7).Bounds = New Rectangle(14, 7, int_Width, int_Height)
        Unitbtn(7).ForeColor = Color.Black
        ' Keys 7 to 9 are cut from the same offsets as keys 3 to 5, so each pair looks the same
        ' and Unit_Click treats them alike.
        Unitbtn(7).BackgroundImage = Copy(btn_Normal, 4, 125)
        Unitbtn(7).PressedImage = Copy(btn_Pressed, 4, 125)

        Unitbtn(8).Visible = True
        Unitbtn(8).Text = Temp_Str & "8"
        Unitbtn(8).Bounds = New Rectangle(14, 39, int_Width, int_Height)
        Unitbtn(8).ForeColor = Color.Black
        Unitbtn(8).BackgroundImage = Copy(btn_Normal, 51, 125)
        Unitbtn(8).PressedImage = Copy(btn_Pressed, 51, 125)

        Unitbtn(9).Visible = True
        Unitbtn(9).Text = Temp_Str & "9"
        Unitbtn(9).Bounds = New Rectangle(14, 71, int_Width, int_Height)
        Unitbtn(9).ForeColor = Color.Black
        Unitbtn(9).BackgroundImage = Copy(btn_Normal, 192, 125)
        Unitbtn(9).PressedImage = Copy(btn_Pressed, 192, 125)
        If btn_Normal IsNot Nothing Then btn_Normal.Dispose()
        If btn_Pressed IsNot Nothing Then btn_Pressed.Dispose()
        If Curr_Skin = 0 Then
            Panel_Unit.BackColor = Color.FromArgb(82, 118, 135)
        ElseIf Curr_Skin = 1 Then
            Panel_Unit.BackColor = Color.FromArgb(128, 128, 128)
        End If
        ' Panel_Unit stays hidden; nothing in this file shows it again.
        Panel_Unit.Visible = False
        lst_From_To.Visible = False
        bool_Unit = True
    End Sub

    ''' <summary>
    ''' Inserts the chosen constant as text. Outside categories 6 and 7 it goes into txtVal at the
    ''' caret; in those two categories it replaces the whole From or To box.
    ''' </summary>
    Private Sub cbConstant_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbConstant.SelectedIndexChanged
        Try
            Call sound_play()
            Dim temp_str As String
            Select Case cbConstant.Text
                Case "Atomic Mass"
                    temp_str = "1.66053886e-27"
                Case "Avogadro Constant"
                    temp_str = "6.0221415e+23"
                Case "Boltzman Constant"
                    temp_str = "1.3806505e-23"
                Case "e"
                    temp_str = "2.7182818284"
                Case "Electron Mass"
                    temp_str = "9.1093826e-31"
                Case "Eulers Constant"
                    temp_str = "2.7182818284"
                Case "Faraday Constant"
                    temp_str = "96485.3383"
                Case "Golden Ratio"
                    temp_str = "1.6180339887"
                Case "PI"
                    temp_str = "3.1415926535"
                Case "Planck Constant"
                    temp_str = "6.6260693e-34"
                Case "Pythagoras Constant"
                    temp_str = "1.414213562"
            End Select
            ' Panel4 is hidden before the lookup. An unlisted name leaves temp_str as Nothing, so
            ' Replace raises an error and the Catch ends the handler, with only that hiding done.
            Panel4.Visible = False
            ' The constants are written with "." and are changed to the local separator, so the
            ' parsing done later reads them correctly.
            temp_str = temp_str.Replace(".", decimalSeparator)
            If Len(temp_str) > 0 Then
                If Category <> 7 And Category <> 6 Then
                    txtVal.Focus()
                    txtVal.SelectedText = temp_str
                Else
                    ' The box whose unit list was opened last takes precedence over focus. Setting
                    ' Text raises that box's TextChanged, which converts the value into the other
                    ' box once both units are chosen.
                    If str_UnitClicked = "From_Unit" Or txt_From.Focused Then
                        txt_From.Focus()
                        txt_From.Text = temp_str
                        txt_From.Select(txt_From.Text.Length, 0)
                    ElseIf str_UnitClicked = "To_Unit" Or txt_To.Focused Then
                        txt_To.Focus()
                        txt_To.Text = temp_str
                        txt_To.Select(txt_To.Text.Length, 0)
                    Else
                        txt_From.Focus()
                        txt_From.Text = temp_str
                        txt_From.Select(txt_From.Text.Length, 0)
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads the embedded unit table. Each line is split on "@"; field 1 is compared with the
    ''' selected property's id, field 3 is the unit name and field 4 is its factor string.
    ''' </summary>
    Private Sub Populate_From_To()
        'Populate unit list from embedded resource

        path = "MxCalcSE.tbUnits.txt"

        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim sr As New IO.StreamReader(assembly.GetManifestResourceStream(path))

        ' SID is applied to the PropId of the selected property, and lines are matched against its
        ' result.
        Dim temp1 As String = SID(CStr(lst_Prop.SelectedValue))
        Dim lineaux As String = ""
        Dim columns() As String

        'create dataset
        ds = Nothing
        If ds Is Nothing Then
            ds = New DataSet("MyCurrency")
            Dim table As New DataTable("Unit")
            table.Columns.Add("Name")
            table.Columns.Add("Value")
            ds.Tables.Add(table)
        End If
        Dim row As DataRow

        lineaux = sr.ReadLine()
        ' The loop ends at the end of the stream, because a Nothing line compares equal to "", or
        ' at the first blank line.
        While lineaux <> ""
            columns = lineaux.Split("@"c)
            If columns(1) = temp1 Then
                row = ds.Tables("Unit").NewRow()
                row("Name") = columns(3)
                row("Value") = columns(4)
                ds.Tables("Unit").Rows.Add(row)
            ElseIf columns(1) > temp1 Then
                Exit While
            End If
            lineaux = sr.ReadLine()
        End While

        sr.Close()
        ' The flag stays up while the list is rebound and cleared, because these changes raise
        ' SelectedIndexChanged. SelectedIndex = -1 leaves no unit chosen.
        bool_lstFromToChanged = True

        ' The factor stays a string in the view and is parsed only when a unit is picked, through
        ' return_value.
        viewFrom = New DataView(ds.Tables("Unit"))
        viewFrom.Sort = "Name"

        With lst_From_To
            .DataSource = Nothing
            .DataSource = viewFrom
            .DisplayMember = "Name"
            .ValueMember = "Value"
            .SelectedIndex = -1
        End With
        bool_lstFromToChanged = False
    End Sub

    ''' <summary>
    ''' Fills lst_Prop from the embedded property table. Field 0 of each line is the id and field 1
    ''' is the display name, and the list is sorted by name. On any error the message is shown.
    ''' </summary>
    Private Sub Populate_Property()
        Try
            Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            path = "MxCalcSE.tbProperty.txt"
            Dim sr As New IO.StreamReader(assembly.GetManifestResourceStream(path))

            Dim lineaux As String = ""
            Dim columns() As String

            'create dataset
            ds = Nothing
            If ds Is Nothing Then
                ds = New DataSet("MyProperty")
                Dim table As New DataTable("Property")
                table.Columns.Add("PropName")
                table.Columns.Add("PropId")
                ds.Tables.Add(table)
            End If
            Dim row As DataRow

            lineaux = sr.ReadLine()
            While lineaux <> ""
                columns = lineaux.Split("@"c)
                row = ds.Tables("Property").NewRow()
                row("PropName") = columns(1)
                row("PropId") = columns(0)
                ds.Tables("Property").Rows.Add(row)
                lineaux = sr.ReadLine()
            End While
            sr.Close()

            ViewProperty = New DataView(ds.Tables("Property"))
            ViewProperty.Sort = "PropName"

            With lst_Prop
                .DataSource = Nothing
                .DataSource = ViewProperty
                .DisplayMember = "PropName"
                .ValueMember = "PropId"
            End With
        Catch err As Exception
            MsgBox(err.Message, MsgBoxStyle.OkOnly, Nothing)
            Dim assembly1 As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            path = "MxCalcSE.Files.tbProperty.txt"
            Dim sr1 As New IO.StreamReader(assembly1.GetManifestResourceStream(path))
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a property reloads the unit list and clears both unit labels and both boxes. With
    ''' the labels empty, calc returns True, so factors of the old property are never applied.
    ''' </summary>
    Private Sub lst_Prop_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_Prop.SelectedIndexChanged
        Try
            If bool_Loaded = True Then
                Call sound_play()
                Call Populate_From_To()
                lbl_Property.Text = lst_Prop.Text
                lbl_From.Text = ""
                lbl_To.Text = ""
                txt_From.Text = ""
                txt_To.Text = ""
                lst_Prop.Visible = False
                txt_From.Focus()
                ' txt_To has just been emptied, so this puts the caret at the start of the empty
                ' txt_From.
                txt_From.Select(txt_To.Text.Length, 0)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while bool_lstFromToChanged is up, so only a user's pick gets this far. A pick made
    ''' with no target just closes the list.
    ''' </summary>
    Private Sub lst_From_To_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_From_To.SelectedIndexChanged
        Try
            If bool_lstFromToChanged = True Then Exit Sub
            Call sound_play()
            Dim temp_str As String
            If str_UnitClicked = "From_Unit" Then
                lbl_From.Text = lst_From_To.Text
                temp_str = CStr(lst_From_To.SelectedValue)
                ' A new From unit keeps the To value and recomputes txt_From from it. For example,
                ' with To = 1 km (Factor(1) = 1000) and From changed to m (Factor(0) = 1),
                ' txt_From becomes 1 * 1000 / 1 = 1000.
                Factor(0) = return_value(temp_str, 1)
                To_Fact = To_Unit.btn_2
                If Not calc() Then
                    Call Calculate_Value()
                End If

                lst_From_To.Visible = False
                txt_From.Focus()
                txt_From.Select(txt_From.Text.Length, 0)
            ElseIf str_UnitClicked = "To_Unit" Then
                lbl_To.Text = lst_From_To.Text
                temp_str = CStr(lst_From_To.SelectedValue)
                ' A new To unit keeps the From value and recomputes txt_To from it.
                Factor(1) = return_value(temp_str, 1)
                To_Fact = To_Unit.btn_1
                If Not calc() Then
                    Call Calculate_Value()
                End If

                lst_From_To.Visible = False
                txt_To.Focus()
                txt_To.Select(txt_To.Text.Length, 0)
            Else
                lst_From_To.Visible = False
            End If
        Catch
            ' On any error the list is still closed, so it does not stay open over the boxes.
            lst_From_To.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Reads a factor of the unit table, written with "." as the decimal mark, through the
    ''' expression parser, as Webmoney.return_value reads a rate.
    ''' </summary>
    Public Function return_value(ByVal val As String, ByVal angle As Integer) As Double
        ' gObjectType is cleared before every parse. A factor such as "0.001" becomes "0,001"
        ' where the comma is the local separator, so the parser reads it as intended. DirectCast
        ' fails unless the parse gives a wDouble.
        MyParser.gObjectType = ""
        Dim ucParse As Object = MyParser.ParseExpression(val.Replace(".", decimalSeparator), angle)
        Dim et As wDouble = DirectCast(ucParse, wDouble)
        Return et.value
    End Function

    ''' <summary>
    ''' True means do not convert: a unit is not chosen yet, or the box To_Fact converts from
    ''' (btn_1 = txt_From, btn_2 = txt_To) holds no number, e.g. "" or a half typed "1E".
    ''' </summary>
    Public Function calc() As Boolean
        If lbl_From.Text = "" Or lbl_To.Text = "" Then Return True
        ' IsNumeric rejects values that are not finished, such as "" or "1E", so no conversion
        ' runs until the source box holds a full number.
        If To_Fact = To_Unit.btn_1 Then Return Not IsNumeric(txt_From.Text)
        Return Not IsNumeric(txt_To.Text)
    End Function

    ''' <summary>
    ''' Converts the box To_Fact names into the other one. Factor(0) and Factor(1) are the base
    ''' units in one From unit and one To unit, so 1000 m (1) gives 1000 * 1 / 1000 = 1 km (1000).
    ''' While the result is written, bool_set is up and txtchange names the box written (1 =
    ''' txt_From, 2 = txt_To), so that box's TextChanged does not convert it back.
    ''' </summary>
    Public Sub Calculate_Value()
        ' The flag is raised before the Try, so the Finally always lowers it and resets txtchange,
        ' even when CDbl fails on the text.
        bool_set = True
        Try
            If To_Fact = To_Unit.btn_1 Then
                txtchange = 2
                ' For example, 2500 in a metre From box (Factor(0) = 1) with km as the To unit
                ' (Factor(1) = 1000) gives 2500 * 1 / 1000 = 2.5, which Show_Label formats for
                ' display.
                txt_To.Text = Show_Label(CStr(CDbl(txt_From.Text) * Factor(0) / Factor(1)))
            Else
                txtchange = 1
                txt_From.Text = Show_Label(CStr(CDbl(txt_To.Text) * Factor(1) / Factor(0)))
            End If
        Finally
            bool_set = False
            txtchange = 0
        End Try
    End Sub

    Private Sub txt_From_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_From.TextChanged
        ' Returns only while Calculate_Value is writing this box. Typing in txt_From converts into
        ' txt_To; typing in txt_To, below, converts the other way.
        If bool_set And txtchange = 1 Then Exit Sub
        To_Fact = To_Unit.btn_1
        If Not calc() Then Call Calculate_Value()
    End Sub

    Private Sub txt_To_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_To.TextChanged
        If bool_set And txtchange = 2 Then Exit Sub
        To_Fact = To_Unit.btn_2
        If Not calc() Then Call Calculate_Value()
    End Sub

    Private Sub Panel3_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        Try
            ' The pen is created and disposed on every paint.
            Dim pen1 As New Pen(Color.FromArgb(197, 240, 123))
            With e.Graphics
                ' Two nested outlines around the property name give a 2-pixel frame.
                .DrawRectangle(pen1, lbl_Property.Left - 2, lbl_Property.Top - 2, lbl_Property.Width + 3, lbl_Property.Height + 3)
                .DrawRectangle(pen1, lbl_Property.Left - 1, lbl_Property.Top - 1, lbl_Property.Width + 1, lbl_Property.Height + 1)
                pen1.Color = Color.White
                ' Double white line along the bottom edge of the panel.
                .DrawLine(pen1, 0, Panel3.Height - 2, Panel3.Width, Panel3.Height - 2)
                .DrawLine(pen1, 0, Panel3.Height - 1, Panel3.Width, Panel3.Height - 1)
            End With
            pen1.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Preferences calls this when the skin changed: the keys, the menu and the function keys of
    ''' the mode are cut again from the new skin's files, and the form and its panels take the
    ''' skin's colour, as Load, Load_buttons and the mode routines did. Modes 8 to 10 and 12 are
    ''' other screens, so Set_Display is not run for them. The unit converter, tip and statistics
    ''' buttons keep the images they were built with.
    ''' </summary>
    Public Sub Reload_Skin()
        Try
            ' Only device types 1 and 2 cut new key images; with any other value the key images
            ' are left as they are.
            If Device_Type = 1 Then
                Load_Images()
            ElseIf Device_Type = 2 Then
                Square()
            End If
            Apply_FormStyle()
            If bool_Menu Then Load_buttons()
            If Category <> 8 And Category <> 9 And Category <> 10 And Category <> 12 Then Set_Display()
            ' The panels copy the form's colour after Apply_FormStyle has run, so they match the
            ' new skin.
            Panel3.BackColor = Me.BackColor
            Pnl_Tip.BackColor = Me.BackColor
            PnlStatistics.BackColor = Me.BackColor
            ' Panel_Unit exists only after Create_UnitConverter has run, which is why bool_Unit
            ' guards it.
            If bool_Unit Then Panel_Unit.BackColor = Me.BackColor
        Catch ex As Exception
        End Try
    End Sub
End Class
