' Keeps the calculator's "from" date boxes consistent as the user types and shows _Date.Get_Day of
' the entered moment in lbl_FDay. It also paints the panel's separators and title, and fills the
' boxes from MxCalcData.xml. Pref_DateTime, shared by the three change handlers, decides which box
' is capped at 12, which is checked against _Date.Max_Days, and the order of the parts in the
' string given to Get_Day. Each handler corrects the boxes first, then calls
' Set_Default_Values_FromDate, then rebuilds the label. bool_Time picks the date or time layout in
' both Load_Data_DateTime and Panel2_Paint.
Partial Public Class Date_Time
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a change to txt_FDay. Comparisons such as Text &gt; 12 convert the text to a number,
    ''' so an empty or non-numeric box throws. The empty Catch then ends the method with the label
    ''' unchanged.
    ''' </summary>
    Public Sub From_Day_Month_Change()
        Try
            If Pref_DateTime = 0 Then
                ' With Pref_DateTime 0, txt_FDay is capped at 12 and passed to Max_Days together
                ' with the year. That is the role txt_FMonth has when Pref_DateTime is 1.
                If txt_FDay.Text > 12 Then
                    ' Removes the character just left of the caret, normally the digit just typed.
                    ' Typing 1 then 3 gives "13" with the caret at 2, so the "3" is deleted and
                    ' "1" stays.
                    txt_FDay.Select(txt_FDay.SelectionStart - 1, 1)
                    txt_FDay.SelectedText = ""
                End If

                ' A day of 29, 30 or 31 is pulled down to the month's length from Max_Days when it
                ' exceeds it.
                If txt_FMonth.Text >= 29 Then
                    If txt_FMonth.Text > _Date.Max_Days(txt_FDay.Text, txt_FYear.Text) Then
                        txt_FMonth.Text = _Date.Max_Days(txt_FDay.Text, txt_FYear.Text)
                    End If
                End If
                Set_Default_Values_FromDate()
                ' The label is rebuilt only after the boxes are corrected, so Get_Day gets the
                ' trimmed or clamped values, ordered txt_FDay/txt_FMonth/txt_FYear for
                ' Pref_DateTime 0.
                lbl_FDay.Text = _Date.Get_Day(txt_FDay.Text & "/" & txt_FMonth.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text)
            ElseIf Pref_DateTime = 1 Then
                ' With Pref_DateTime 1, the box being edited is checked against Max_Days of its
                ' month and year. An excess drops the last typed digit instead of clamping the
                ' value.
                If txt_FDay.Text > _Date.Max_Days(txt_FMonth.Text, txt_FYear.Text) Then
                    txt_FDay.Select(txt_FDay.SelectionStart - 1, 1)
                    txt_FDay.SelectedText = ""
                End If
                Set_Default_Values_FromDate()
                lbl_FDay.Text = _Date.Get_Day(txt_FMonth.Text & "/" & txt_FDay.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of From_Day_Month_Change for a change to txt_FMonth. The box being edited loses its
    ''' last typed character when too large, while the other box is clamped down to the limit.
    ''' </summary>
    Public Sub From_Month_Day_Change()
        Try
            If Pref_DateTime = 0 Then
                ' For Pref_DateTime 0, txt_FMonth is limited by Max_Days(txt_FDay, year). Here the
                ' excess digit is deleted rather than clamped as in the other handler.
                If txt_FMonth.Text > _Date.Max_Days(txt_FDay.Text, txt_FYear.Text) Then
                    txt_FMonth.Select(txt_FMonth.SelectionStart - 1, 1)
                    txt_FMonth.SelectedText = ""
                End If
                Set_Default_Values_FromDate()
                lbl_FDay.Text = _Date.Get_Day(txt_FDay.Text & "/" & txt_FMonth.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text)
            ElseIf Pref_DateTime = 1 Then
                If txt_FMonth.Text > 12 Then
                    txt_FMonth.Select(txt_FMonth.SelectionStart - 1, 1)
                    txt_FMonth.SelectedText = ""
                End If

                ' Clamps the box not being edited. If txt_FDay holds 31 and Max_Days returns 30
                ' for the new month and year, txt_FDay becomes 30. Values below 29 are left alone
                ' without calling Max_Days.
                If txt_FDay.Text >= 29 Then
                    If txt_FDay.Text > _Date.Max_Days(txt_FMonth.Text, txt_FYear.Text) Then
                        txt_FDay.Text = _Date.Max_Days(txt_FMonth.Text, txt_FYear.Text)
                    End If
                End If
                Set_Default_Values_FromDate()
                lbl_FDay.Text = _Date.Get_Day(txt_FMonth.Text & "/" & txt_FDay.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' CInt throws on empty or non-numeric text, and the Catch swallows it. A year of zero or less
    ''' skips the update and leaves the label as it was. The day and month boxes are not rechecked
    ''' against the new year here.
    ''' </summary>
    Public Sub From_Year_Change()
        Try
            If CInt(txt_FYear.Text) > 0 Then
                Set_Default_Values_FromDate()
                If Pref_DateTime = 0 Then
                    lbl_FDay.Text = _Date.Get_Day(txt_FDay.Text & "/" & txt_FMonth.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text)
                ElseIf Pref_DateTime = 1 Then
                    lbl_FDay.Text = _Date.Get_Day(txt_FMonth.Text & "/" & txt_FDay.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub



    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        Try
            ' Separators are drawn at fixed pixel positions in two rows, y 45 and y 133. The
            ' culture's date separator goes between the first three parts, a dash before the time,
            ' and colons between the time parts.
            Dim myFont As New Font("Arial", 12, FontStyle.Bold)
            Dim objPen As Pen = New Pen(Color.FromArgb(197, 240, 123))
            Dim bShad As Brush = New SolidBrush(Panel2.BackColor)
            Dim Separator As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
            With e.Graphics
                .DrawString(Separator, myFont, Brushes.White, 52, 45)
                .DrawString(Separator, myFont, Brushes.White, 83, 45)

                .DrawString("-", myFont, Brushes.White, 128, 45)
                .DrawString(":", myFont, Brushes.White, 160, 45)
                .DrawString(":", myFont, Brushes.White, 193, 45)


                .DrawString(Separator, myFont, Brushes.White, 52, 133)
                .DrawString(Separator, myFont, Brushes.White, 83, 133)

                .DrawString("-", myFont, Brushes.White, 128, 133)
                .DrawString(":", myFont, Brushes.White, 160, 133)
                .DrawString(":", myFont, Brushes.White, 193, 133)

                ' Two nested outlines one pixel apart, filled inside with the panel's own back
                ' colour, make a double-bordered strip that the title is then written over.
                .DrawRectangle(objPen, 3, 2, 190, 19)
                .DrawRectangle(objPen, 4, 3, 188, 17)
                .FillRectangle(bShad, 5, 4, 186, 15)
            End With
            myFont.Dispose()
            myFont = New Font("Arial", 12, FontStyle.Bold)
            If bool_Time = False Then
                e.Graphics.DrawString("Date Calculator", myFont, Brushes.White, 30, 2)
            Else
                e.Graphics.DrawString("Time Calculator", myFont, Brushes.White, 30, 2)
            End If
            myFont.Dispose()
            objPen.Dispose()
            bShad.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the boxes from the DATETIME section of MxCalcData.xml; each value is a comma-separated
    ''' list split into parts. A list with fewer parts than the code indexes raises an index
    ''' exception, and this method has no Catch. For example, fdate and tdate need six parts: day,
    ''' month, year, hour, minute, second.
    ''' </summary>
    Private Sub Load_Data_DateTime()
        Dim arr_Intreval() As String
        If bool_Time = False Then ' Date
            Dim str_FDate() As String = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "fdate").Split(",")
            txt_FDay.Text = str_FDate(0)
            txt_FMonth.Text = str_FDate(1)
            txt_FYear.Text = str_FDate(2)
            txt_FHour.Text = str_FDate(3)
            txt_FMin.Text = str_FDate(4)
            txt_FSec.Text = str_FDate(5)

            Dim str_TDate() As String = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "tdate").Split(",")
            txt_TDay.Text = str_TDate(0)
            txt_TMonth.Text = str_TDate(1)
            txt_TYear.Text = str_TDate(2)
            txt_THour.Text = str_TDate(3)
            txt_TMin.Text = str_TDate(4)
            txt_TSec.Text = str_TDate(5)


            arr_Intreval = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "dateintreval").Split(",")
            Dim Intrevalitems As String = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "dateintrevalitems")
            ' The items count says how many interval parts were saved, and the parts fill the
            ' boxes from the seconds end. With "2" and "5,30", txt_RMin gets 5, txt_RSec gets 30,
            ' and the day and hour boxes are hidden. A count other than 1 to 4 changes no box.
            ' This method only hides boxes and never shows one.
            If Intrevalitems = "4" Then
                txt_RDay.Text = arr_Intreval(0)
                txt_RHour.Text = arr_Intreval(1)
                txt_RMin.Text = arr_Intreval(2)
                txt_RSec.Text = arr_Intreval(3)
            ElseIf Intrevalitems = "3" Then
                txt_RDay.Visible = False
                txt_RHour.Text = arr_Intreval(0)
                txt_RMin.Text = arr_Intreval(1)
                txt_RSec.Text = arr_Intreval(2)
            ElseIf Intrevalitems = "2" Then
                txt_RDay.Visible = False
                txt_RHour.Visible = False
                txt_RMin.Text = arr_Intreval(0)
                txt_RSec.Text = arr_Intreval(1)
            ElseIf Intrevalitems = "1" Then
                txt_RDay.Visible = False
                txt_RHour.Visible = False
                txt_RMin.Visible = False
                txt_RSec.Text = arr_Intreval(0)
            End If
            ' Arrange_RControl is called only after the visibility above is settled.
            Arrange_RControl()
            txt_FDay.Focus()
            ' Puts the caret after the loaded text, so the next typed digit is appended. That is
            ' the character the change handlers delete when the value is too large.
            txt_FDay.Select(txt_FDay.Text.Length, 0)
        Else 'Time
            Dim str_tFTime() As String = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "ftime").Split(",")
            Dim tFTimeItems As String = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "ftimeitems")
            ' Same count scheme as the date interval, applied to the "from" time boxes.
            ' Arrange_tFControl follows once their visibility is set.
            If tFTimeItems = "4" Then
                txt_tFDay.Text = str_tFTime(0)
                txt_tFHour.Text = str_tFTime(1)
                txt_tFMin.Text = str_tFTime(2)
                txt_tFSec.Text = str_tFTime(3)
            ElseIf tFTimeItems = "3" Then
                txt_tFDay.Visible = False
                txt_tFHour.Text = str_tFTime(0)
                txt_tFMin.Text = str_tFTime(1)
                txt_tFSec.Text = str_tFTime(2)
            ElseIf tFTimeItems = "2" Then
                txt_tFDay.Visible = False
                txt_tFHour.Visible = False
                txt_tFMin.Text = str_tFTime(0)
                txt_tFSec.Text = str_tFTime(1)
            ElseIf tFTimeItems = "1" Then
                txt_tFDay.Visible = False
                txt_tFHour.Visible = False
                txt_tFMin.Visible = False
                txt_tFSec.Text = str_tFTime(0)
            End If
            Arrange_tFControl()

            Dim str_tTTime() As String = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "ttime").Split(",")
            Dim tTTimeItems As String = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "ttimeitems")
            If tTTimeItems = "4" Then
                txt_tTDay.Text = str_tTTime(0)
                txt_tTHour.Text = str_tTTime(1)
                txt_tTMin.Text = str_tTTime(2)
                txt_tTSec.Text = str_tTTime(3)
            ElseIf tTTimeItems = "3" Then
                txt_tTDay.Visible = False
                txt_tTHour.Text = str_tTTime(0)
                txt_tTMin.Text = str_tTTime(1)
                txt_tTSec.Text = str_tTTime(2)
            ElseIf tTTimeItems = "2" Then
                txt_tTDay.Visible = False
                txt_tTHour.Visible = False
                txt_tTMin.Text = str_tTTime(0)
                txt_tTSec.Text = str_tTTime(1)
            ElseIf tTTimeItems = "1" Then
                txt_tTDay.Visible = False
                txt_tTHour.Visible = False
                txt_tTMin.Visible = False
                txt_tTSec.Text = str_tTTime(0)
            End If
            Arrange_tTControl()

            ' arr_Intreval is shared with the date branch. Only one branch runs per load, so the
            ' interval boxes get either the date intervals or the time intervals.
            arr_Intreval = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "timeintreval").Split(",")
            Dim timeintrevalitems As String = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "timeintrevalitems")
            If timeintrevalitems = "4" Then
                txt_RDay.Text = arr_Intreval(0)
                txt_RHour.Text = arr_Intreval(1)
                txt_RMin.Text = arr_Intreval(2)
                txt_RSec.Text = arr_Intreval(3)
            ElseIf timeintrevalitems = "3" Then
                txt_RDay.Visible = False
                txt_RHour.Text = arr_Intreval(0)
                txt_RMin.Text = arr_Intreval(1)
                txt_RSec.Text = arr_Intreval(2)
            ElseIf timeintrevalitems = "2" Then
                txt_RDay.Visible = False
                txt_RHour.Visible = False
                txt_RMin.Text = arr_Intreval(0)
                txt_RSec.Text = arr_Intreval(1)
            ElseIf timeintrevalitems = "1" Then
                txt_RDay.Visible = False
                txt_RHour.Visible = False
                txt_RMin.Visible = False
                txt_RSec.Text = arr_Intreval(0)
            End If
            Arrange_RControl()
            ' In time mode, focus goes to txt_RSec, the one interval box that none of the counts
            ' hide.
            txt_RSec.Focus()
            txt_RSec.Select(txt_RSec.Text.Length, 0)
        End If
    End Sub

End Class
