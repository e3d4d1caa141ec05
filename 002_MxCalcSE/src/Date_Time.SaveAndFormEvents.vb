' Saves the date or time calculator's fields to MxCalcData.xml and handles the form's paint,
' closing, key and resize events. bool_Time chooses between date mode and time mode, both for what
' is saved and for the title that is drawn, and bool_Ptrt chooses where that title goes. On
' closing, the form saves first and then closes obj_main1 unless bool_close is set. The Up and
' Down keys set Category before calling Menu_Click. A resize redoes the layout through
' Set_Location_Solver_NumericPad, but only after bool_Initialize is true.
Partial Public Class Date_Time

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each Write_XML call reloads and rewrites the whole file, so one save does several full file
    ''' writes. The integer item counts become strings when passed, because Write_XML takes its
    ''' value as a String.
    ''' </summary>
    Private Sub Save_Data_DateTime()
        Dim str_Temp As String
        If (bool_Time = False) Then
            ' Date mode stores the from and to dates as six fields each: day, month, year, hour,
            ' minute and second, each followed by a comma. For example, day 1, month 2, year 2020,
            ' 3:04:05 is saved as "1,2,2020,3,4,5,".
            str_Temp = txt_FDay.Text + "," + txt_FMonth.Text + "," + txt_FYear.Text + "," + txt_FHour.Text + "," + txt_FMin.Text + "," + txt_FSec.Text + ","
            clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "fdate", str_Temp)
            str_Temp = txt_TDay.Text + "," + txt_TMonth.Text + "," + txt_TYear.Text + "," + txt_THour.Text + "," + txt_TMin.Text + "," + txt_TSec.Text + ","
            clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "tdate", str_Temp)
            ' The interval is saved as a count plus a comma list of the visible boxes. The checks
            ' run from widest to narrowest, so with day hidden and hour 2, minute 3 and second 4
            ' visible, the count is 3 and the list is "2,3,4". If the seconds box is hidden,
            ' nothing is written and both keys keep their earlier values.
            If txt_RDay.Visible = True And txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "dateintrevalitems", 4)
                str_Temp = txt_RDay.Text + "," + txt_RHour.Text + "," + txt_RMin.Text + "," + txt_RSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "dateintreval", str_Temp)

            ElseIf txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "dateintrevalitems", 3)
                str_Temp = txt_RHour.Text + "," + txt_RMin.Text + "," + txt_RSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "dateintreval", str_Temp)

            ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "dateintrevalitems", 2)
                str_Temp = txt_RMin.Text + "," + txt_RSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "dateintreval", str_Temp)
            ElseIf txt_RSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "dateintrevalitems", 1)
                str_Temp = txt_RSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "dateintreval", str_Temp)
            End If
        Else
            ' Time mode writes the interval with the same layout under the time keys, then saves
            ' the from and to times under the same visibility rules.
            If txt_RDay.Visible = True And txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "timeintrevalitems", 4)
                str_Temp = txt_RDay.Text + "," + txt_RHour.Text + "," + txt_RMin.Text + "," + txt_RSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "timeintreval", str_Temp)

            ElseIf txt_RHour.Visible = True And txt_RMin.Visible = True And txt_RSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "timeintrevalitems", 3)
                str_Temp = txt_RHour.Text + "," + txt_RMin.Text + "," + txt_RSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "timeintreval", str_Temp)

            ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "timeintrevalitems", 2)
                str_Temp = txt_RMin.Text + "," + txt_RSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "timeintreval", str_Temp)
            ElseIf txt_RSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "timeintrevalitems", 1)
                str_Temp = txt_RSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "timeintreval", str_Temp)
            End If

            ' For example, with day 1, hour 2, minute 3 and second 4 all visible, ftimeitems gets
            ' 4 and ftime gets "1,2,3,4".
            If txt_tFDay.Visible = True And txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ftimeitems", 4)
                str_Temp = txt_tFDay.Text + "," + txt_tFHour.Text + "," + txt_tFMin.Text + "," + txt_tFSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ftime", str_Temp)

            ElseIf txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ftimeitems", 3)
                str_Temp = txt_tFHour.Text + "," + txt_tFMin.Text + "," + txt_tFSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ftime", str_Temp)

            ElseIf txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ftimeitems", 2)
                str_Temp = txt_tFMin.Text + "," + txt_tFSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ftime", str_Temp)
            ElseIf txt_tFSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ftimeitems", 1)
                str_Temp = txt_tFSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ftime", str_Temp)
            End If
            ' The to time repeats the from time's pattern under ttimeitems and ttime.
            If txt_tTDay.Visible = True And txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ttimeitems", 4)
                str_Temp = txt_tTDay.Text + "," + txt_tTHour.Text + "," + txt_tTMin.Text + "," + txt_tTSec.Text

                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ttime", str_Temp)

            ElseIf txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ttimeitems", 3)
                str_Temp = txt_tTHour.Text + "," + txt_tTMin.Text + "," + txt_tTSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ttime", str_Temp)

            ElseIf txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ttimeitems", 2)
                str_Temp = txt_tTMin.Text + "," + txt_tTSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ttime", str_Temp)
            ElseIf txt_tTSec.Visible = True Then
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ttimeitems", 1)
                str_Temp = txt_tTSec.Text
                clsXML.Write_XML("\MxCalcData.xml", "DATETIME", "ttime", str_Temp)
            End If
        End If

    End Sub
    Private Sub Date_Time_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim newfont As New Font("Arial", 14, FontStyle.Bold)
        Dim newfont1 As New Font("Arial", 12, FontStyle.Bold)

        Dim newbrush As Drawing.SolidBrush
        newbrush = New Drawing.SolidBrush(Me.BackColor)
        Dim textbrush As New SolidBrush(Color.FromArgb(128, 128, 128))

        Dim firstGraphics1 As System.Drawing.Graphics = e.Graphics
        ' Clears a 184 by 28 band at (27,253) with the back colour before drawing. This band
        ' covers the title position used when bool_Ptrt is true.
        firstGraphics1.FillRectangle(newbrush, 27, 253, 184, 28)
        If bool_Time = False Then
            ' When bool_Ptrt is true the title is drawn at (40,255), otherwise at (85,191).
            If bool_Ptrt = True Then
                firstGraphics1.DrawString("Date Calculator", newfont, textbrush, 40, 255)
            Else
                firstGraphics1.DrawString("Date Calculator", newfont, textbrush, 85, 191)
            End If
        Else
            If bool_Ptrt = True Then
                firstGraphics1.DrawString("Time Calculator", newfont, textbrush, 40, 255)
            Else
                firstGraphics1.DrawString("Time Calculator", newfont, textbrush, 85, 191)

            End If

        End If
        ' The brushes and fonts are created on every paint and disposed here to release their GDI
        ' resources.
        textbrush.Dispose()
        newbrush.Dispose()
        newfont1.Dispose()
        newfont.Dispose()
    End Sub


    Private Sub Date_Time_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Saving happens before anything else closes. When bool_close is False, the form obj_main1
        ' is closed as well.
        Save_Data_DateTime()
        If bool_close = False Then
            obj_main1.Close()
        End If
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim m As Object
        ' KeyData includes modifier flags, so these cases match only the bare arrow keys. A
        ' combination such as Shift+Up matches no case.
        Select Case e.KeyData
            Case Keys.Up
                ' Up selects category 12 and Down selects category 9, and Menu_Click then acts on
                ' the current Category value. m is never assigned, so Menu_Click receives Nothing
                ' as its sender.
                Category = 12
                Menu_Click(m, e)
            Case Keys.Down
                Category = 9
                Menu_Click(m, e)
            Case Keys.Left
                Move_Cursor_Left()
            Case Keys.Right
                Move_Cursor_Right()
        End Select
    End Sub

    Private Sub Date_Time_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Resize events are ignored until bool_Initialize is set.
            If bool_Initialize = False Then
                Exit Sub
            End If
            ' And binds tighter than Or, so this test means (294 high and 240 wide) or (214 high
            ' and 320 wide). Any other size skips the relayout.
            If Me.Height = 294 And Me.Width = 240 Or Me.Height = 214 And Me.Width = 320 Then

                ' Orientation comes from the primary screen, not the form. A screen wider than
                ' tall sets bool_Ptrt False, and one taller than wide sets it True. A square
                ' screen changes nothing, and any exception is swallowed by the empty Catch.
                If Screen.PrimaryScreen.Bounds.Width > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
                    bool_Ptrt = False
                    Set_Location_Solver_NumericPad()
                ElseIf Screen.PrimaryScreen.Bounds.Width < Screen.PrimaryScreen.Bounds.Height Then
                    bool_Ptrt = True
                    Set_Location_Solver_NumericPad()
                End If
            End If
        Catch

        End Try

    End Sub

End Class
