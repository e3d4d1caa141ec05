' Handles the calculate buttons, the switch between calendar dates and plain durations, and the
' layout of the interval boxes on the date/time form. In date mode, one end's fields are joined
' into a text date in the order set by Pref_DateTime and moved by the interval in seconds through
' _Date.Sub_Date or _Date.Add_Date. In duration mode, both sides are summed to seconds and passed
' to _Date.Time_Diff. The shared bool_Time flag picks the branch in each method. Since the
' calculations decide which boxes to sum from their Visible state, toggle_Datetime must run after
' the flag changes, and results pass back through the shared arr_temp.
Option Strict Off
Option Explicit On
Imports System.Math
Partial Public Class Date_Time
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the start side from the end side and the interval, the reverse of btn_ToCalc_Click,
    ''' and writes nothing to the end or interval boxes.
    ''' </summary>
    Private Sub btn_FromCalc_Click()
        Try
            Dim rs As Double
            Dim str_tDate As String
            ' Runs before any interval box is read by CDbl, in both modes.
            Set_Default_Values_Interval()

            If bool_Time = False Then
                Set_Default_Values_ToDate()
                ' Joins the end fields into "D/M/Y h:m:s" when Pref_DateTime is 0, or "M/D/Y
                ' h:m:s" when it is 1, so the text matches the chosen day and month order.
                If Pref_DateTime = 0 Then
                    str_tDate = txt_TDay.Text & "/" & txt_TMonth.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text
                ElseIf Pref_DateTime = 1 Then
                    str_tDate = txt_TMonth.Text & "/" & txt_TDay.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text
                End If

                ' Only the first branch that matches counts, so hidden boxes are ignored, and rs
                ' stays 0 if no interval box is visible. Example: 1 day, 2 h, 3 min, 4 s gives
                ' 86400 + 7200 + 180 + 4 = 93784 seconds.
                If txt_RDay.Visible = True And txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs = CDbl(txt_RDay.Text) * 3600 * 24 + CDbl(txt_RHour.Text) * 3600 + CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs = CDbl(txt_RHour.Text) * 3600 + CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs = CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RSec.Visible = True Then
                    rs = CDbl(txt_RSec.Text)
                End If

                ' The returned array is read as six parts: the first two in the same day/month
                ' order as the input text, then year, hour, minute and second at indexes 2 to 5.
                arr_temp = _Date.Sub_Date(str_tDate, rs)

                ' Indexes 0 and 1 are swapped back for month-first order, so each box gets its own
                ' part.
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
                ' Runs only after all six start boxes hold the new values.
                From_Day_Month_Change()
            Else
                ' Duration mode reads the end duration boxes, so their defaults are set before
                ' t_rs is summed.
                Set_Default_Values_ToTime()
                If txt_RDay.Visible = True And txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs = CDbl(txt_RDay.Text) * 3600 * 24 + CDbl(txt_RHour.Text) * 3600 + CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs = CDbl(txt_RHour.Text) * 3600 + CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs = CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RSec.Visible = True Then
                    rs = CDbl(txt_RSec.Text)
                End If
                ' Every CDbl here runs before any result field is written. Non-numeric text
                ' throws, and the Catch reports the error and leaves the start fields as they were.
                Dim t_rs As Double
                ' t_rs is the end duration in seconds, built with the same visible-box rule as rs.
                If txt_tTDay.Visible = True And txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    t_rs = CDbl(txt_tTDay.Text) * 3600 * 24 + CDbl(txt_tTHour.Text) * 3600 + CDbl(txt_tTMin.Text) * 60 + CDbl(txt_tTSec.Text)
                ElseIf txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    t_rs = CDbl(txt_tTHour.Text) * 3600 + CDbl(txt_tTMin.Text) * 60 + CDbl(txt_tTSec.Text)
                ElseIf txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    t_rs = CDbl(txt_tTMin.Text) * 60 + CDbl(txt_tTSec.Text)
                ElseIf txt_tTSec.Visible = True Then
                    t_rs = CDbl(txt_tTSec.Text)
                End If
                ' The last Time_Diff argument is the largest unit, picked by how many start fields
                ' are visible: days, hours, minutes, then seconds only.
                If txt_tFDay.Visible = True And txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    ' The interval goes in with its sign flipped, next to the end total, whereas
                    ' btn_ToCalc_Click passes the interval unchanged next to the start total.
                    arr_temp = _Date.Time_Diff(-rs, t_rs, ReferencedDurationUnits.Days)
                ElseIf txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(-rs, t_rs, ReferencedDurationUnits.Hours)
                ElseIf txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(-rs, t_rs, ReferencedDurationUnits.Minutes)
                ElseIf txt_tFSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(-rs, t_rs, ReferencedDurationUnits.Seconds)
                End If
                ' Result parts are read in the order days, hours, minutes, seconds, so four
                ' entries are expected whichever unit was passed.
                txt_tFDay.Text = arr_temp(0)
                txt_tFHour.Text = arr_temp(1)
                txt_tFMin.Text = arr_temp(2)
                txt_tFSec.Text = arr_temp(3)
            End If
        Catch ex As Exception
            ' Any failure in either mode, such as text that CDbl cannot convert, ends up here and
            ' is shown to the user.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the end side from the start side and the interval, leaving the start and interval
    ''' boxes as they were.
    ''' </summary>
    Private Sub btn_ToCalc_Click()
        Try
            Dim rs1, rs2 As Double
            Dim str_fDate As String
            Set_Default_Values_Interval()
            If bool_Time = False Then
                Set_Default_Values_FromDate()
                If Pref_DateTime = 0 Then
                    ' Same day/month ordering rule as the end-date text in btn_FromCalc_Click,
                    ' applied here to the start fields.
                    str_fDate = txt_FDay.Text & "/" & txt_FMonth.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text
                ElseIf Pref_DateTime = 1 Then
                    str_fDate = txt_FMonth.Text & "/" & txt_FDay.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text
                End If
                If txt_RDay.Visible = True And txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs1 = CDbl(txt_RDay.Text) * 3600 * 24 + CDbl(txt_RHour.Text) * 3600 + CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs1 = CDbl(txt_RHour.Text) * 3600 + CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs1 = CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RSec.Visible = True Then
                    rs1 = CDbl(txt_RSec.Text)
                End If

                ' Add_Date returns its parts in the same layout as Sub_Date, so the index mapping
                ' below mirrors the one used for the start fields.
                arr_temp = _Date.Add_Date(str_fDate, rs1)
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
                ' Called after all six end boxes are written.
                To_Day_Month_Change()
            Else
                Set_Default_Values_FromTime()
                ' rs1 is the interval in seconds. In duration mode it is passed to Time_Diff
                ' without a sign change.
                If txt_RDay.Visible = True And txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs1 = CDbl(txt_RDay.Text) * 3600 * 24 + CDbl(txt_RHour.Text) * 3600 + CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs1 = CDbl(txt_RHour.Text) * 3600 + CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    rs1 = CDbl(txt_RMin.Text) * 60 + CDbl(txt_RSec.Text)
                ElseIf txt_RSec.Visible = True Then
                    rs1 = CDbl(txt_RSec.Text)
                End If

                ' rs2 is the start duration in seconds, taken from whichever start boxes are
                ' visible.
                If txt_tFDay.Visible = True And txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    rs2 = CDbl(txt_tFDay.Text) * 3600 * 24 + CDbl(txt_tFHour.Text) * 3600 + CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                ElseIf txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    rs2 = CDbl(txt_tFHour.Text) * 3600 + CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                ElseIf txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    rs2 = CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                ElseIf txt_tFSec.Visible = True Then
                    rs2 = CDbl(txt_tFSec.Text)
                End If
                ' The result's largest unit follows which end fields are visible, the same way
                ' btn_FromCalc_Click uses the start fields.
                If txt_tTDay.Visible = True And txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(rs1, rs2, ReferencedDurationUnits.Days)
                ElseIf txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(rs1, rs2, ReferencedDurationUnits.Hours)
                ElseIf txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(rs1, rs2, ReferencedDurationUnits.Minutes)
                ElseIf txt_tTSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(rs1, rs2, ReferencedDurationUnits.Seconds)
                End If
                txt_tTDay.Text = arr_temp(0)
                txt_tTHour.Text = arr_temp(1)
                txt_tTMin.Text = arr_temp(2)
                txt_tTSec.Text = arr_temp(3)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the set of boxes for the current mode and hides the other. The Visible flags set here
    ''' are what both calculate methods test to choose their sums and result units.
    ''' </summary>
    Public Sub toggle_Datetime()
        Try
            Panel2.Visible = True
            ' A False bool_Time means date mode: the full date fields are shown and the duration
            ' boxes and their labels are hidden.
            If bool_Time = False Then
                txt_FDay.Visible = True
                txt_FMonth.Visible = True
                txt_FYear.Visible = True
                txt_FHour.Visible = True
                txt_FMin.Visible = True
                txt_FSec.Visible = True

                txt_TDay.Visible = True
                txt_TMonth.Visible = True
                txt_TYear.Visible = True
                txt_THour.Visible = True
                txt_TMin.Visible = True
                txt_TSec.Visible = True

                txt_tFDay.Visible = False
                txt_tFMin.Visible = False
                txt_tFHour.Visible = False
                txt_tFSec.Visible = False

                txt_tTDay.Visible = False
                txt_tTMin.Visible = False
                txt_tTHour.Visible = False
                txt_tTSec.Visible = False
                txt_FDay.Visible = True
                txt_FMonth.Visible = True
                txt_TDay.Visible = True
                txt_TMonth.Visible = True
                lbl_FDay.Visible = True
                lbl_TDay.Visible = True

                lbl_tTDay.Visible = False
                lbl_tTHour.Visible = False
                lbl_tTMin.Visible = False
                lbl_tTSec.Visible = False
                lbl_tFDay.Visible = False
                lbl_tFHour.Visible = False
                lbl_tFMin.Visible = False
                lbl_tFSec.Visible = False
                ' In date mode, both date ends are reset to their defaults and then given their
                ' day/month update, in that order.
                Set_Default_Values_FromDate()
                Set_Default_Values_ToDate()
                From_Day_Month_Change()
                To_Day_Month_Change()
                ' Keypad buttons 23 and 25 are visible only in duration mode, and 26 and 27 only
                ' in date mode.
                btn_Keypad(23).Visible = False
                btn_Keypad(25).Visible = False
                btn_Keypad(26).Visible = True
                btn_Keypad(27).Visible = True
            Else
                ' Duration mode hides every calendar field and shows the four
                ' day/hour/minute/second boxes on each side.
                txt_FDay.Visible = False
                txt_FMonth.Visible = False
                txt_FYear.Visible = False
                txt_FHour.Visible = False
                txt_FMin.Visible = False
                txt_FSec.Visible = False

                txt_TDay.Visible = False
                txt_TMonth.Visible = False
                txt_TYear.Visible = False
                txt_THour.Visible = False
                txt_TMin.Visible = False
                txt_TSec.Visible = False

                txt_tFDay.Visible = True
                txt_tFMin.Visible = True
                txt_tFHour.Visible = True
                txt_tFSec.Visible = True

                txt_tTDay.Visible = True
                txt_tTMin.Visible = True
                txt_tTHour.Visible = True
                txt_tTSec.Visible = True

                lbl_FDay.Visible = False
                lbl_TDay.Visible = False

                lbl_tTDay.Visible = True
                lbl_tTHour.Visible = True
                lbl_tTMin.Visible = True
                lbl_tTSec.Visible = True
                lbl_tFDay.Visible = True
                lbl_tFHour.Visible = True
                lbl_tFMin.Visible = True
                lbl_tFSec.Visible = True
                btn_Keypad(23).Visible = True
                btn_Keypad(25).Visible = True
                btn_Keypad(26).Visible = False
                btn_Keypad(27).Visible = False
            End If
            ' After a toggle, all four interval boxes are visible in either mode, so the
            ' calculations take their four-box branch unless something else hides boxes later.
            txt_RDay.Visible = True
            txt_RHour.Visible = True
            txt_RMin.Visible = True
            txt_RSec.Visible = True
        Catch ex As Exception
            ' Errors while toggling are not shown to the user, unlike the calculate buttons.
            Dim str_buff As String = ex.Message.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Switches between date mode and duration mode and stores the new mode in the XML data file.
    ''' </summary>
    Private Sub DateTime_Click()
        Try
            ' Called while bool_Time still holds the mode being left.
            Save_Data_DateTime()
            If bool_Time = True Then
                bool_Time = False
                ' Stores 0 for date mode and 1 for duration mode, matching the new value of
                ' bool_Time.
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "type", CStr(0))
            Else
                bool_Time = True
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "type", CStr(1))
            End If
            ' The boxes are reshown for the new mode before Load_Data_DateTime runs, so loading
            ' happens with the new mode's fields visible.
            toggle_Datetime()
            Load_Data_DateTime()
            Panel2.Refresh()
            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the interval boxes by how many are visible. Each layout starts at left 12 and ends
    ''' near 217, and each unit label sits at the right edge of its box.
    ''' </summary>
    Public Sub Arrange_RControl()
        Try
            If txt_RDay.Visible = True And txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                ' Four boxes, each 40 wide, placed 55 apart: 12, 67, 122, 177. The day label sits
                ' at 12 + 40 = 52, and the last box ends at 177 + 40 = 217.
                txt_RDay.Left = 12
                txt_RHour.Left = 67
                txt_RMin.Left = 122
                txt_RSec.Left = 177
                txt_RDay.Width = 40
                txt_RHour.Width = 40
                txt_RMin.Width = 40
                txt_RSec.Width = 40
                lbl_RDay.Left = 52
                lbl_RHour.Left = 107
                lbl_RMin.Left = 162
            ElseIf txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                ' Three boxes, each 58 wide, placed 73 apart. The hour label sits at 12 + 58 = 70,
                ' and the last box ends at 158 + 58 = 216.
                txt_RHour.Left = 12
                txt_RMin.Left = 85
                txt_RSec.Left = 158
                txt_RHour.Width = 58
                txt_RMin.Width = 58
                txt_RSec.Width = 58
                lbl_RHour.Left = 70
                lbl_RMin.Left = 143
            ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                ' Two boxes, each 95 wide. The minute label sits at 12 + 95 = 107, and the seconds
                ' box ends at 122 + 95 = 217.
                txt_RMin.Left = 12
                txt_RSec.Left = 122
                txt_RMin.Width = 95
                txt_RSec.Width = 95
                lbl_RMin.Left = 107
            ElseIf txt_RSec.Visible = True Then
                ' A lone seconds box spans the row, from 12 to 12 + 205 = 217.
                txt_RSec.Left = 12
                txt_RSec.Width = 205
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
