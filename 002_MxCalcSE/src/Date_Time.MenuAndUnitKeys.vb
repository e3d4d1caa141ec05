' Handles the date and time form's slide-out menu and its unit-cycling duration fields.
' Load_buttons cuts skin image sheets into per-button pictures and lays out a visible first page
' of buttons 0 to 13 and a hidden second page of buttons 14 to 22. Menu_Click dispatches on each
' button's Text, which Load_buttons sets to "Menu_" plus the button index. Most menu entries set
' the shared Category and bool_EqSolve, show obj_main1 and close this form. The Now handlers fill
' the From and To fields from _Date.Todays_date, and the AddRemove handlers fold the visible
' duration fields into seconds and redisplay them in the next unit set of a fixed cycle on each
' click.
Option Explicit On
Partial Public Class Date_Time
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches on the sender's Text rather than its identity, so a button whose Text differs
    ''' from "Menu_" plus a handled number matches no case. Any exception, including a sender that
    ''' is not a PictureButton, is caught and discarded.
    ''' </summary>
    Private Sub Menu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            sound_play()
            Dim menu_temp As PictureButton = sender
            ' Category values do not follow the button index: Menu_3 gives 5, Menu_4 gives 4,
            ' Menu_7 gives 7, Menu_15 gives 11 and Menu_16 gives 13.
            Select Case menu_temp.Text
                Case "Menu_0"
                    Category = 1
                    bool_EqSolve = True

                    ' obj_main1 is shown before this form closes, and bool_close is set before
                    ' Close so it is already True while the form closes; focus is then handed to
                    ' the main form through txt_focus.
                    obj_main1.Show()

                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()

                Case "Menu_1"
                    Category = 2
                    bool_EqSolve = True

                    obj_main1.Show()

                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()

                Case "Menu_2"
                    Category = 3
                    bool_EqSolve = True

                    obj_main1.Show()

                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()

                Case "Menu_3"
                    Category = 5
                    bool_EqSolve = True

                    obj_main1.Show()

                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()

                Case "Menu_4"
                    Category = 4
                    bool_EqSolve = True

                    obj_main1.Show()

                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()



                Case "Menu_5"
                    Category = 6
                    bool_EqSolve = True

                    obj_main1.Show()

                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()

                ' Unlike the other category entries, focus goes straight to txt_From, and Select
                ' with the text length and zero width places the caret after the last character
                ' without selecting anything.
                Case "Menu_7"
                    Category = 7
                    bool_EqSolve = True

                    obj_main1.Show()

                    bool_close = True
                    Me.Close()
                    obj_main1.txt_From.Focus()
                    obj_main1.txt_From.Select((obj_main1.txt_From.Text.Length), 0)

                ' The currency and solver entries clear bool_EqSolve and hand control to FuncClass
                ' instead of showing obj_main1.
                Case "Menu_6"
                    bool_EqSolve = False
                    FuncClass.mnu_Currency_Click()
                    bool_close = True
                    Me.Close()


                Case "Menu_8"
                    bool_EqSolve = False
                    FuncClass.mnu_Solver_Click()
                    bool_close = True
                    Me.Close()
                ' Menu_14 only hides the menu panel; this form stays open.
                Case "Menu_14"
                    Panel_Menu.Visible = False
                Case "Menu_15"
                    Category = 11
                    bool_EqSolve = True

                    obj_main1.Show()

                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                Case "Menu_16"
                    Category = 13
                    bool_EqSolve = True

                    obj_main1.Show()

                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                ' Preferences and register hide the panel and then this form with Hide, not Close,
                ' and leave bool_close unchanged.
                Case "Menu_9"
                    FuncClass.mnu_Preferences_Click()
                    Panel_Menu.Visible = False
                    Me.Hide()

                Case "Menu_10"
                    FuncClass.mnu_register_Click()
                    Panel_Menu.Visible = False
                    Me.Hide()


                ' Switches between the two nine-button pages, using Menubtn(0) visibility as the
                ' page indicator: if the first page is showing, buttons 14 to 22 replace it, and
                ' otherwise the reverse. Buttons 9 to 13 are not touched, so they stay visible on
                ' both pages.
                Case "Menu_11"
                    If Menubtn(0).Visible = True Then
                        For i = 0 To 8
                            Menubtn(i).Visible = False
                        Next
                        For i = 14 To 22
                            Menubtn(i).Visible = True
                        Next
                    Else
                        For i = 0 To 8
                            Menubtn(i).Visible = True
                        Next
                        For i = 14 To 22
                            Menubtn(i).Visible = False
                        Next
                    End If
                Case "Menu_12"
                    Help()
                    Panel_Menu.Visible = False
                Case "Menu_13"
                    Dim hwnd As IntPtr
                    Panel_Menu.Visible = False
                    ' The window is looked up by its title.
                    hwnd = FindWindow(Nothing, (Me.Text))
                    ' ShowWindow minimizes whichever window FindWindow returned, which is the
                    ' first top-level window whose caption matches this form's Text.
                    ShowWindow(hwnd, SW_MINIMIZE)
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the menu from a normal and a pressed image sheet chosen by Curr_Skin; each button
    ''' receives the part of each sheet at its own x,y offset through Copy, so button bounds and
    ''' sheet layout must agree. With a Curr_Skin other than 0 or 1, img1 and img2 stay Nothing when
    ''' passed to Copy.
    ''' </summary>
    Sub Load_buttons()
        Dim i As Integer
        Dim img1, img2 As Bitmap
        If Curr_Skin = 0 Then
            img1 = New System.Drawing.Bitmap(AppPath() & "/Menu.gif")
            img2 = New System.Drawing.Bitmap(AppPath() & "/Menu_Pressed.gif")


        ElseIf Curr_Skin = 1 Then
            img1 = New System.Drawing.Bitmap(AppPath() & "/Menu1.gif")
            img2 = New System.Drawing.Bitmap(AppPath() & "/Menu_Pressed1.gif")


        End If
        int_height = 50
        int_width = 77

        Dim xx, yy As Integer
        xx = 0 : yy = 0


        Dim Img_Name As String
        Img_Name = "Menu_"

        For i = 0 To 8
            ' Wraps after three buttons: x runs 0, 77, 154, then 231 exceeds 230, so buttons 0 to
            ' 8 form three columns by three rows at y 0, 50 and 100.
            If xx > (255 - 25) Then
                xx = 0 : yy = yy + 50

            End If
            Menubtn(i).Visible = True
            Menubtn(i).Text = Img_Name & i
            Menubtn(i).Bounds = New System.Drawing.Rectangle(xx, yy, int_width, int_height)
            Menubtn(i).ForeColor = System.Drawing.Color.Black
            Menubtn(i).BackgroundImage = Copy(img1, (xx), (yy))

            Menubtn(i).PressedImage = Copy(img2, (xx), (yy))
            xx = xx + 77

        Next

        int_height = 50
        int_width = 36

        xx = 0 : yy = 150
        Img_Name = "Menu_"


        ' Narrow 36-pixel buttons along y 150. When i reaches 11 the loop jumps to 12 and leaves
        ' an 86-pixel gap, so buttons land at x 0 (button 9), 36 (button 10), 158 (button 12) and
        ' 194 (button 13).
        For i = 9 To 13

            If i = 11 Then
                i = i + 1
                xx = xx + 86
            End If
            Menubtn(i).Visible = True
            Menubtn(i).Text = Img_Name & i


            Menubtn(i).Bounds = New System.Drawing.Rectangle(xx, yy, int_width, int_height)
            Menubtn(i).ForeColor = System.Drawing.Color.Black
            Menubtn(i).BackgroundImage = Copy(img1, (xx), (yy))

            Menubtn(i).PressedImage = Copy(img2, (xx), (yy))
            xx = xx + 36

        Next

        int_height = 50
        int_width = 86

        ' Button 11 fills the gap left by the loop: x 72 plus width 86 ends at 158, exactly where
        ' button 12 starts.
        xx = 72 : yy = 150


        Menubtn(11).Visible = True
        Menubtn(11).Text = Img_Name & 11


        Menubtn(11).Bounds = New System.Drawing.Rectangle(xx, yy, int_width, int_height)
        Menubtn(11).ForeColor = System.Drawing.Color.Black
        Menubtn(11).BackgroundImage = Copy(img1, (xx), (yy))

        Menubtn(11).PressedImage = Copy(img2, (xx), (yy))

        ' The second page reuses the first-page grid positions with the MenuNext sheets, so its
        ' pictures come from the same offsets of a different image.
        If Curr_Skin = 0 Then
            img1 = New System.Drawing.Bitmap(AppPath() & "/MenuNext.gif")
            img2 = New System.Drawing.Bitmap(AppPath() & "/MenuNext_Pressed.gif")


        ElseIf Curr_Skin = 1 Then
            img1 = New System.Drawing.Bitmap(AppPath() & "/MenuNext1.gif")
            img2 = New System.Drawing.Bitmap(AppPath() & "/MenuNext_Pressed1.gif")


        End If

        int_height = 50
        int_width = 77

        xx = 0 : yy = 0
        Img_Name = "Menu_"

        For i = 14 To 22
            If xx > (255 - 25) Then
                xx = 0 : yy = yy + 50

            End If
            ' Second-page buttons start hidden; Menu_11 reveals them.
            Menubtn(i).Visible = False
            Menubtn(i).Text = Img_Name & i
            Menubtn(i).Bounds = New System.Drawing.Rectangle(xx, yy, int_width, int_height)
            Menubtn(i).ForeColor = System.Drawing.Color.Black
            Menubtn(i).BackgroundImage = Copy(img1, (xx), (yy))

            Menubtn(i).PressedImage = Copy(img2, (xx), (yy))
            xx = xx + 77

        Next
        ' bool_Menu is set once every button is laid out, and the panel stays hidden until opened.
        bool_Menu = True
        Panel_Menu.Visible = False
    End Sub

    ''' <summary>
    ''' Applies one background color to the form and both panels so they match.
    ''' </summary>
    Public Sub apply_style(ByVal color1 As Color)
        Panel2.BackColor = color1
        Me.BackColor = color1
        Panel_Menu.BackColor = color1

    End Sub
    '--------------------From_----------------------

    Private Sub btn_FromNow_Click()
        ' Entries 0 and 1 of Todays_date fill day and month in that order when Pref_DateTime is 0
        ' and swapped when it is 1; any other value leaves both fields unchanged. Entries 2 to 5
        ' go to year, hour, minute and second.
        arr_temp = _Date.Todays_date()

        If Pref_DateTime = 0 Then
            txt_FDay.Text = arr_temp(0)
            txt_FMonth.Text = arr_temp(1)
        ElseIf Pref_DateTime = 1 Then
            txt_FDay.Text = arr_temp(1)
            txt_FMonth.Text = arr_temp(0)
        End If
        txt_FYear.Text = arr_temp(2)
        txt_FHour.Text = arr_temp(3)
        txt_FMin.Text = arr_temp(4)
        txt_FSec.Text = arr_temp(5)

    End Sub

    '--------------------To_-------------------------
    Private Sub btn_ToNow_Click()
        ' Same index mapping as the From fields, written to the To fields.
        arr_temp = _Date.Todays_date()
        If Pref_DateTime = 0 Then
            txt_TDay.Text = arr_temp(0)
            txt_TMonth.Text = arr_temp(1)

        ElseIf Pref_DateTime = 1 Then
            txt_TDay.Text = arr_temp(1)
            txt_TMonth.Text = arr_temp(0)
        End If
        txt_TYear.Text = arr_temp(2)
        txt_THour.Text = arr_temp(3)
        txt_TMin.Text = arr_temp(4)
        txt_TSec.Text = arr_temp(5)

    End Sub
    ''' <summary>
    ''' Each click folds the visible interval fields into one seconds total and redisplays it in the
    ''' next unit set, cycling from days-hours-minutes-seconds to hours-minutes-seconds, to
    ''' minutes-seconds, to seconds only, and back to all four. bool_Time chooses _Date.Time_Diff
    ''' instead of Intreval_Calc for the conversion. Non-numeric text throws during implicit
    ''' conversion and the catch ignores it, leaving the fields as Set_Default_Values_Interval left
    ''' them.
    ''' </summary>
    Private Sub btn_AddRemove_Click()
        Dim Time_Val As Double
        Try
            Set_Default_Values_Interval()
            If (bool_Time = False) Then
                If txt_RDay.Visible = True And txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    ' Example: 1 day, 2 h, 3 min, 4 s gives 86400 + 7200 + 180 + 4 = 93784
                    ' seconds, passed with Hours to match the hours, minutes and seconds fields
                    ' shown next.
                    Time_Val = txt_RDay.Text * 3600 * 24 + txt_RHour.Text * 3600 + txt_RMin.Text * 60 + txt_RSec.Text
                    arr_temp = _Date.Intreval_Calc(Time_Val, ReferencedDurationUnits.Hours)
                    txt_RDay.Visible = False : txt_RHour.Visible = True : txt_RMin.Visible = True : txt_RSec.Visible = True
                ElseIf txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    Time_Val = txt_RHour.Text * 3600 + txt_RMin.Text * 60 + txt_RSec.Text
                    arr_temp = _Date.Intreval_Calc(Time_Val, ReferencedDurationUnits.Minutes)
                    txt_RDay.Visible = False : txt_RHour.Visible = False : txt_RMin.Visible = True : txt_RSec.Visible = True
                ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    Time_Val = txt_RMin.Text * 60 + txt_RSec.Text
                    arr_temp = _Date.Intreval_Calc(Time_Val, ReferencedDurationUnits.Seconds)
                    txt_RDay.Visible = False : txt_RHour.Visible = False : txt_RMin.Visible = False : txt_RSec.Visible = True
                ElseIf txt_RSec.Visible = True Then
                    Time_Val = txt_RSec.Text
                    ' From seconds only the Days unit is requested and all four fields return,
                    ' closing the cycle.
                    arr_temp = _Date.Intreval_Calc(Time_Val, ReferencedDurationUnits.Days)
                    txt_RDay.Visible = True : txt_RHour.Visible = True : txt_RMin.Visible = True : txt_RSec.Visible = True
                End If
            Else
                If txt_RDay.Visible = True And txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    Time_Val = txt_RDay.Text * 3600 * 24 + txt_RHour.Text * 3600 + txt_RMin.Text * 60 + txt_RSec.Text
                    arr_temp = _Date.Time_Diff(Time_Val, ReferencedDurationUnits.Hours)
                    txt_RDay.Visible = False : txt_RHour.Visible = True : txt_RMin.Visible = True : txt_RSec.Visible = True
                ElseIf txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    Time_Val = txt_RHour.Text * 3600 + txt_RMin.Text * 60 + txt_RSec.Text
                    arr_temp = _Date.Time_Diff(Time_Val, ReferencedDurationUnits.Minutes)
                    txt_RDay.Visible = False : txt_RHour.Visible = False : txt_RMin.Visible = True : txt_RSec.Visible = True
                ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    Time_Val = txt_RMin.Text * 60 + txt_RSec.Text
                    arr_temp = _Date.Time_Diff(Time_Val, ReferencedDurationUnits.Seconds)
                    txt_RDay.Visible = False : txt_RHour.Visible = False : txt_RMin.Visible = False : txt_RSec.Visible = True
                ElseIf txt_RSec.Visible = True Then
                    Time_Val = txt_RSec.Text
                    arr_temp = _Date.Time_Diff(Time_Val, ReferencedDurationUnits.Days)
                    txt_RDay.Visible = True : txt_RHour.Visible = True : txt_RMin.Visible = True : txt_RSec.Visible = True
                End If
            End If
            ' Entries 0 to 3 of the result go to the day, hour, minute and second boxes whether or
            ' not each is visible; Arrange_RControl then repositions the visible ones.
            txt_RDay.Text = arr_temp(0) : txt_RHour.Text = arr_temp(1) : txt_RMin.Text = arr_temp(2) : txt_RSec.Text = arr_temp(3)
            Arrange_RControl()
        Catch ex As Exception

        End Try
    End Sub

    '-----------------------------------------------date_time_To_------------
    Private Sub btn_TAddRemove_Click()
        ' Runs the same unit cycle for the To-time duration fields, after
        ' Set_Default_Values_ToTime has filled their defaults.
        Dim Time_Val As Double
        Try
            Set_Default_Values_ToTime()
            If (bool_Time = False) Then
                If txt_TYear.Visible = True And txt_THour.Visible = True And txt_TMin.Visible = True And txt_TSec.Visible = True Then
                    Time_Val = txt_tTDay.Text * 3600 * 24 + txt_tTHour.Text * 3600 + txt_tTMin.Text * 60 + txt_tTSec.Text
                    arr_temp = _Date.Intreval_Calc(Time_Val, ReferencedDurationUnits.Hours)
                    txt_TYear.Visible = False : txt_THour.Visible = True : txt_TMin.Visible = True : txt_TSec.Visible = True
                ElseIf txt_THour.Visible = True And txt_TMin.Visible = True And txt_TSec.Visible = True Then
                    Time_Val = txt_tTHour.Text * 3600 + txt_tTMin.Text * 60 + txt_tTSec.Text
                    arr_temp = _Date.Intreval_Calc(Time_Val, ReferencedDurationUnits.Minutes)
                    txt_THour.Visible = False : txt_TMin.Visible = True : txt_TSec.Visible = True
                ElseIf txt_TMin.Visible = True And txt_TSec.Visible = True Then
                    Time_Val = txt_tTMin.Text * 60 + txt_tTSec.Text
                    arr_temp = _Date.Intreval_Calc(Time_Val, ReferencedDurationUnits.Seconds)
                    txt_TMin.Visible = False : txt_TSec.Visible = True
                ElseIf txt_TSec.Visible = True Then
                    Time_Val = txt_tTSec.Text
                    arr_temp = _Date.Intreval_Calc(Time_Val, ReferencedDurationUnits.Days)
                    txt_TYear.Visible = True : txt_THour.Visible = True : txt_TMin.Visible = True : txt_TSec.Visible = True
                End If
            Else
                ' With bool_Time set, the cycle runs on the tT fields through _Date.Time_Diff,
                ' stepping through the same four unit sets as the interval handler.
                If txt_tTDay.Visible = True And txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    Time_Val = txt_tTDay.Text * 3600 * 24 + txt_tTHour.Text * 3600 + txt_tTMin.Text * 60 + txt_tTSec.Text
                    arr_temp = _Date.Time_Diff(Time_Val, ReferencedDurationUnits.Hours)
                    txt_tTDay.Visible = False : txt_tTHour.Visible = True : txt_tTMin.Visible = True : txt_tTSec.Visible = True
                ElseIf txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    Time_Val = txt_tTHour.Text * 3600 + txt_tTMin.Text * 60 + txt_tTSec.Text
                    arr_temp = _Date.Time_Diff(Time_Val, ReferencedDurationUnits.Minutes)
                    txt_tTHour.Visible = False : txt_tTMin.Visible = True : txt_tTSec.Visible = True
                ElseIf txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    Time_Val = txt_tTMin.Text * 60 + txt_tTSec.Text
                    arr_temp = _Date.Time_Diff(Time_Val, ReferencedDurationUnits.Seconds)
                    txt_tTMin.Visible = False : txt_tTSec.Visible = True
                ElseIf txt_tTSec.Visible = True Then
                    Time_Val = txt_tTSec.Text
                    arr_temp = _Date.Time_Diff(Time_Val, ReferencedDurationUnits.Days)
                    txt_tTDay.Visible = True : txt_tTHour.Visible = True : txt_tTMin.Visible = True : txt_tTSec.Visible = True
                End If
            End If

            ' The four result entries go back into the tT boxes and Arrange_tTControl repositions
            ' them; an exception anywhere above skips this and is swallowed by the catch.
            txt_tTDay.Text = arr_temp(0) : txt_tTHour.Text = arr_temp(1) : txt_tTMin.Text = arr_temp(2) : txt_tTSec.Text = arr_temp(3)
            Arrange_tTControl()
        Catch ex As Exception

        End Try
    End Sub

End Class
