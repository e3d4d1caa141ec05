' Lays out and fills the date and time entry boxes of the Date_Time form, and keeps the "to" date
' consistent while it is typed. The two Arrange routines place whichever visible run of boxes ends
' in seconds across the same span, from 12 to about 217 pixels. The Set_Default_Values routines
' fill blank boxes with today's date, "00" or "0". The change handlers call them, then build the
' "to" date as a month/day/year hour:min:sec string for _Date.Get_Day and put the result into
' lbl_TDay. Pref_DateTime 0 or 1 decides which box holds the month, and every routine ends
' silently on any exception.
Partial Public Class Date_Time
    Inherits System.Windows.Forms.Form

    'Private Declarations

    Public Sub Arrange_tFControl()
        Try
            ' Only a visible run that ends at seconds is laid out. With four boxes, each is 40
            ' wide at a 55 pixel step and each label sits at its box's left plus 40, so the
            ' seconds box ends at 177+40=217. If the seconds box is hidden, no branch matches and
            ' nothing moves.
            If txt_tFDay.Visible = True And txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                txt_tFDay.Left = 12
                txt_tFHour.Left = 67
                txt_tFMin.Left = 122
                txt_tFSec.Left = 177

                txt_tFDay.Width = 40
                txt_tFHour.Width = 40
                txt_tFMin.Width = 40
                txt_tFSec.Width = 40

                lbl_tFDay.Left = 52
                lbl_tFHour.Left = 107
                lbl_tFMin.Left = 162

            ElseIf txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                ' Three boxes step by 73 and are 58 wide, ending at 158+58=216, and each label
                ' follows its box at left plus 58.
                txt_tFHour.Left = 12
                txt_tFMin.Left = 85
                txt_tFSec.Left = 158

                txt_tFHour.Width = 58
                txt_tFMin.Width = 58
                txt_tFSec.Width = 58

                lbl_tFHour.Left = 70
                lbl_tFMin.Left = 143

            ElseIf txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                ' Two boxes 95 wide end at 122+95=217, and the minute label sits at the box's
                ' right edge, 12+95=107.
                txt_tFMin.Left = 12
                txt_tFSec.Left = 122

                txt_tFMin.Width = 95
                txt_tFSec.Width = 95

                lbl_tFMin.Left = 107

            ElseIf txt_tFSec.Visible = True Then
                ' A lone seconds box takes the whole 12 to 217 span, and no label is moved.
                txt_tFSec.Left = 12

                txt_tFSec.Width = 205
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub Arrange_tTControl()
        ' Same positions and widths as Arrange_tFControl, applied to the "to" time boxes and
        ' labels.
        Try
            If txt_tTDay.Visible = True And txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                txt_tTDay.Left = 12
                txt_tTHour.Left = 67
                txt_tTMin.Left = 122
                txt_tTSec.Left = 177

                txt_tTDay.Width = 40
                txt_tTHour.Width = 40
                txt_tTMin.Width = 40
                txt_tTSec.Width = 40

                lbl_tTDay.Left = 52
                lbl_tTHour.Left = 107
                lbl_tTMin.Left = 162
            ElseIf txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                txt_tTHour.Left = 12
                txt_tTMin.Left = 85
                txt_tTSec.Left = 158

                txt_tTHour.Width = 58
                txt_tTMin.Width = 58
                txt_tTSec.Width = 58

                lbl_tTHour.Left = 70
                lbl_tTMin.Left = 143
            ElseIf txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                txt_tTMin.Left = 12
                txt_tTSec.Left = 122

                txt_tTMin.Width = 95
                txt_tTSec.Width = 95

                lbl_tTMin.Left = 107
            ElseIf txt_tTSec.Visible = True Then
                txt_tTSec.Left = 12

                txt_tTSec.Width = 205
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Set_Default_Values_FromDate()
        Try
            ' With Pref_DateTime 0 the Day box holds the month and the Month box holds the day,
            ' which is why they get Now.Month and Now.Day. Blank, "0" and "00" all count as unset.
            If Pref_DateTime = 0 Then
                If txt_FDay.Text = "" Or txt_FDay.Text = "0" Or txt_FDay.Text = "00" Then
                    txt_FDay.Text = Now.Month
                End If
                If txt_FMonth.Text = "" Or txt_FMonth.Text = "0" Or txt_FMonth.Text = "00" Then
                    txt_FMonth.Text = Now.Day
                End If
            ElseIf Pref_DateTime = 1 Then
                If txt_FDay.Text = "" Or txt_FDay.Text = "0" Or txt_FDay.Text = "00" Then
                    txt_FDay.Text = Now.Day
                End If
                If txt_FMonth.Text = "" Or txt_FMonth.Text = "0" Or txt_FMonth.Text = "00" Then
                    txt_FMonth.Text = Now.Month
                End If
            End If
            ' A non-blank year is compared to 0 as a number, so "0000" is also reset. Non-numeric
            ' text throws here, which skips the hour, minute and second defaults below.
            If txt_FYear.Text = "" Then
                txt_FYear.Text = Now.Year
            ElseIf txt_FYear.Text = 0 Then
                txt_FYear.Text = Now.Year
            End If
            ' Blank time parts become "00" so every place in the time string later built for
            ' Get_Day has a value.
            If txt_FHour.Text = "" Then txt_FHour.Text = "00"
            If txt_FMin.Text = "" Then txt_FMin.Text = "00"
            If txt_FSec.Text = "" Then txt_FSec.Text = "00"
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Set_Default_Values_ToDate()
        Try
            ' Does the same as Set_Default_Values_FromDate for the "to" boxes. Each To_ change
            ' handler calls it before building the string for Get_Day.
            If Pref_DateTime = 0 Then
                If txt_TDay.Text = "" Or txt_TDay.Text = "0" Or txt_TDay.Text = "00" Then
                    txt_TDay.Text = Now.Month
                End If
                If txt_TMonth.Text = "" Or txt_TMonth.Text = "0" Or txt_TMonth.Text = "00" Then
                    txt_TMonth.Text = Now.Day
                End If
            ElseIf Pref_DateTime = 1 Then
                If txt_TDay.Text = "" Or txt_TDay.Text = "0" Or txt_TDay.Text = "00" Then
                    txt_TDay.Text = Now.Day
                End If
                If txt_TMonth.Text = "" Or txt_TMonth.Text = "0" Or txt_TMonth.Text = "00" Then
                    txt_TMonth.Text = Now.Month
                End If
            End If
            If txt_TYear.Text = "" Then
                txt_TYear.Text = Now.Year
            ElseIf txt_TYear.Text = 0 Then
                txt_TYear.Text = Now.Year
            End If
            If txt_THour.Text = "" Then txt_THour.Text = "00"
            If txt_TMin.Text = "" Then txt_TMin.Text = "00"
            If txt_TSec.Text = "" Then txt_TSec.Text = "00"
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Set_Default_Values_Interval()
        Try
            ' Interval parts default to "0" rather than "00", and only when blank.
            If txt_RDay.Text = "" Then txt_RDay.Text = "0"
            If txt_RHour.Text = "" Then txt_RHour.Text = "0"
            If txt_RMin.Text = "" Then txt_RMin.Text = "0"
            If txt_RSec.Text = "" Then txt_RSec.Text = "0"
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Set_Default_Values_ToTime()
        Try
            ' Blank "to" time parts become "0"; existing text, even non-numeric, is left as it is.
            If txt_tTDay.Text = "" Then txt_tTDay.Text = "0"
            If txt_tTHour.Text = "" Then txt_tTHour.Text = "0"
            If txt_tTMin.Text = "" Then txt_tTMin.Text = "0"
            If txt_tTSec.Text = "" Then txt_tTSec.Text = "0"
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Set_Default_Values_FromTime()
        Try
            ' Blank "from" time parts become "0", the same way as for the "to" time boxes.
            If txt_tFDay.Text = "" Then txt_tFDay.Text = "0"
            If txt_tFHour.Text = "" Then txt_tFHour.Text = "0"
            If txt_tFMin.Text = "" Then txt_tFMin.Text = "0"
            If txt_tFSec.Text = "" Then txt_tFSec.Text = "0"
        Catch ex As Exception

        End Try
    End Sub

    Public Sub To_Day_Month_Change()
        Try
            If Pref_DateTime = 0 Then
                ' In mode 0 this box is the month, and its text is compared as a number. A value
                ' over 12 loses the character before the caret, so typing "13" with the caret at
                ' the end leaves "1". An empty or non-numeric box throws, and the rest of the
                ' routine is skipped.
                If txt_TDay.Text > 12 Then
                    txt_TDay.Select(txt_TDay.SelectionStart - 1, 1)
                    txt_TDay.SelectedText = ""
                End If

                ' A day of 29, 30 or 31 is pulled down to Max_Days for the month and year when it
                ' exceeds it; smaller days are not checked here.
                If txt_TMonth.Text >= 29 Then
                    If txt_TMonth.Text > _Date.Max_Days(txt_TDay.Text, txt_TYear.Text) Then
                        txt_TMonth.Text = _Date.Max_Days(txt_TDay.Text, txt_TYear.Text)
                    End If
                End If
                Set_Default_Values_ToDate()
                ' The string is month/day/year in both modes, because in mode 0 the Day box holds
                ' the month.
                lbl_TDay.Text = _Date.Get_Day(txt_TDay.Text & "/" & txt_TMonth.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text)
            ElseIf Pref_DateTime = 1 Then
                ' In mode 1 this box is the day. If it exceeds Max_Days for the month and year,
                ' the digit before the caret is removed, so "31" typed in a month where Max_Days
                ' returns 30 becomes "3".
                If txt_TDay.Text > _Date.Max_Days(txt_TMonth.Text, txt_TYear.Text) Then
                    txt_TDay.Select(txt_TDay.SelectionStart - 1, 1)
                    txt_TDay.SelectedText = ""
                End If
                Set_Default_Values_ToDate()
                lbl_TDay.Text = _Date.Get_Day(txt_TMonth.Text & "/" & txt_TDay.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub To_Month_Day_Change()
        Try
            If Pref_DateTime = 0 Then
                ' In mode 0 the Month box holds the day, so it is checked against Max_Days of the
                ' month in the Day box. If it is too big, the character before the caret is
                ' removed.
                If txt_TMonth.Text > _Date.Max_Days(txt_TDay.Text, txt_TYear.Text) Then
                    txt_TMonth.Select(txt_TMonth.SelectionStart - 1, 1)
                    txt_TMonth.SelectedText = ""
                End If
                Set_Default_Values_ToDate()
                lbl_TDay.Text = _Date.Get_Day(txt_TDay.Text & "/" & txt_TMonth.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text)
            ElseIf Pref_DateTime = 1 Then
                ' In mode 1 the Month box holds the month, so a value over 12 loses its last typed
                ' character, as the Day box does in mode 0.
                If txt_TMonth.Text > 12 Then
                    txt_TMonth.Select(txt_TMonth.SelectionStart - 1, 1)
                    txt_TMonth.SelectedText = ""
                End If
                ' Changing the month can leave the day out of range, so it is pulled to
                ' Max_Days; other days stay as typed.
                If txt_TDay.Text >= 29 Then
                    If txt_TDay.Text > _Date.Max_Days(txt_TMonth.Text, txt_TYear.Text) Then
                        txt_TDay.Text = _Date.Max_Days(txt_TMonth.Text, txt_TYear.Text)
                    End If
                End If
                Set_Default_Values_ToDate()
                lbl_TDay.Text = _Date.Get_Day(txt_TMonth.Text & "/" & txt_TDay.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub To_Year_Change()
        Try
            ' CInt throws on a blank or non-numeric year, so nothing updates until a year above 0
            ' is entered. Defaults are applied only after this check, so this routine never fills
            ' the year itself.
            If CInt(txt_TYear.Text) > 0 Then
                Set_Default_Values_ToDate()
                If Pref_DateTime = 0 Then
                    lbl_TDay.Text = _Date.Get_Day(txt_TDay.Text & "/" & txt_TMonth.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text)
                ElseIf Pref_DateTime = 1 Then
                    lbl_TDay.Text = _Date.Get_Day(txt_TMonth.Text & "/" & txt_TDay.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
