' Implements two button handlers of a date-and-time form. Each turns the entered values into a
' call on _Date and writes the four returned entries into day, hour, minute and second boxes. The
' visibility of those boxes acts as shared state: it picks the ReferencedDurationUnits value
' passed to _Date. In the add/remove handler it is also changed on each click, so the breakdown
' cycles through units. bool_Time switches between date mode and pure time mode, and arr_temp
' carries each result from the _Date call to the text boxes. Both handlers call the
' Set_Default_Values_* routines before reading any field and show any exception in a message box.
Partial Public Class Date_Time
    Inherits System.Windows.Forms.Form

#Region " Variables and Objects "
#End Region

#Region " Controls "
#End Region

#Region " Form Events And Functions "

    ''' <summary>
    ''' Re-expresses the duration in the tF boxes in the next unit on each click. The cascade tests
    ''' the widest visible set first, so with day, hour, minute and second all shown it asks for
    ''' Hours and hides the day box. The following clicks ask for Minutes and then Seconds. With
    ''' only seconds shown it asks for Days and shows every box again.
    ''' </summary>
    Private Sub btn_FAddRemove_Click()
        Try
            Set_Default_Values_FromTime()
            ' Duration totalled in seconds, for example 1 day 2 h 3 min 4 s gives 86400 + 7200 +
            ' 180 + 4 = 93784.
            Dim tempadd As Double
            If bool_Time = False Then
                If txt_FYear.Visible = True And txt_FHour.Visible = True And txt_FMin.Visible = True And txt_FSec.Visible = True Then
                    tempadd = CDbl(txt_tFDay.Text) * 3600 * 24 + CDbl(txt_tFHour.Text) * 3600 + CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                    arr_temp = _Date.Intreval_Calc(tempadd, ReferencedDurationUnits.Hours)
                    txt_FYear.Visible = False
                    txt_FHour.Visible = True
                    txt_FMin.Visible = True
                    txt_FSec.Visible = True
                ElseIf txt_FHour.Visible = True And txt_FMin.Visible = True And txt_FSec.Visible = True Then
                    tempadd = CDbl(txt_tFHour.Text) * 3600 + CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                    arr_temp = _Date.Intreval_Calc(tempadd, ReferencedDurationUnits.Minutes)
                    txt_FHour.Visible = False
                    txt_FMin.Visible = True
                    txt_FSec.Visible = True
                ElseIf txt_FMin.Visible = True And txt_FSec.Visible = True Then
                    tempadd = CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                    arr_temp = _Date.Intreval_Calc(tempadd, ReferencedDurationUnits.Seconds)
                    txt_FMin.Visible = False
                    txt_FSec.Visible = True
                ElseIf txt_FSec.Visible = True Then
                    tempadd = CDbl(txt_tFSec.Text)
                    arr_temp = _Date.Intreval_Calc(tempadd, ReferencedDurationUnits.Days)
                    txt_FYear.Visible = True
                    txt_FHour.Visible = True
                    txt_FMin.Visible = True
                    txt_FSec.Visible = True
                End If
            Else
                ' In time mode the visibility tests and the values read both use the tF boxes, so
                ' the box hidden by the previous click decides which branch runs now.
                If txt_tFDay.Visible = True And txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    ' A hidden box is left out of the total, so after the day box is hidden only
                    ' hours, minutes and seconds are summed.
                    tempadd = CDbl(txt_tFDay.Text) * 3600 * 24 + CDbl(txt_tFHour.Text) * 3600 + CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                    arr_temp = _Date.Time_Diff(tempadd, ReferencedDurationUnits.Hours)
                    txt_tFDay.Visible = False
                    txt_tFHour.Visible = True
                    txt_tFMin.Visible = True
                    txt_tFSec.Visible = True
                ElseIf txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    tempadd = CDbl(txt_tFHour.Text) * 3600 + CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                    arr_temp = _Date.Time_Diff(tempadd, ReferencedDurationUnits.Minutes)
                    txt_tFHour.Visible = False
                    txt_tFMin.Visible = True
                    txt_tFSec.Visible = True
                ElseIf txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    tempadd = CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                    arr_temp = _Date.Time_Diff(tempadd, ReferencedDurationUnits.Seconds)
                    txt_tFMin.Visible = False
                    txt_tFSec.Visible = True
                ElseIf txt_tFSec.Visible = True Then
                    tempadd = CDbl(txt_tFSec.Text)
                    ' Wraps the cycle around: after Days the full four-box layout is restored, so
                    ' the next click starts at Hours again.
                    arr_temp = _Date.Time_Diff(tempadd, ReferencedDurationUnits.Days)
                    txt_tFDay.Visible = True
                    txt_tFHour.Visible = True
                    txt_tFMin.Visible = True
                    txt_tFSec.Visible = True
                End If
            End If
            ' This assumes a result of at least four entries. On a first call where no branch ran,
            ' arr_temp is Nothing, and the error ends in the Catch.
            txt_tFDay.Text = arr_temp(0)
            txt_tFHour.Text = arr_temp(1)
            txt_tFMin.Text = arr_temp(2)
            txt_tFSec.Text = arr_temp(3)
            ' Called only after all four boxes hold the new result and their new visibility.
            Call Arrange_tFControl()
        Catch ex As Exception
            ' CDbl fails on non-numeric text before any box text is assigned, so such a failure
            ' leaves the displayed values unchanged.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Computes the interval between the From and To entries. The unit is chosen by which result
    ''' boxes are visible: all four give Days, without the day box Hours, minutes and seconds only
    ''' Minutes, and seconds only Seconds.
    ''' </summary>
    Private Sub btn_IntrevalCalc_Click()
        Try
            If bool_Time = False Then
                Set_Default_Values_FromDate()
                Set_Default_Values_ToDate()
                If txt_RDay.Visible = True And txt_RMin.Visible = True And txt_RHour.Visible = True And txt_RSec.Visible = True Then
                    ' Pref_DateTime picks the field order of the built strings: 0 gives
                    ' day/month/year h:m:s and 1 gives month/day/year h:m:s. For any other value
                    ' no call is made, and arr_temp keeps the result of the previous operation.
                    If Pref_DateTime = 0 Then
                        arr_temp = _Date.Date_Diff(txt_FDay.Text & "/" & txt_FMonth.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text, txt_TDay.Text & "/" & txt_TMonth.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text, ReferencedDurationUnits.Days)
                    ElseIf Pref_DateTime = 1 Then
                        arr_temp = _Date.Date_Diff(txt_FMonth.Text & "/" & txt_FDay.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text, txt_TMonth.Text & "/" & txt_TDay.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text, ReferencedDurationUnits.Days)
                    End If
                ElseIf txt_RMin.Visible = True And txt_RHour.Visible = True And txt_RSec.Visible = True Then
                    If Pref_DateTime = 0 Then
                        arr_temp = _Date.Date_Diff(txt_FDay.Text & "/" & txt_FMonth.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text, txt_TDay.Text & "/" & txt_TMonth.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text, ReferencedDurationUnits.Hours)
                    ElseIf Pref_DateTime = 1 Then
                        arr_temp = _Date.Date_Diff(txt_FMonth.Text & "/" & txt_FDay.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text, txt_TMonth.Text & "/" & txt_TDay.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text, ReferencedDurationUnits.Hours)
                    End If
                ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    If Pref_DateTime = 0 Then
                        arr_temp = _Date.Date_Diff(txt_FDay.Text & "/" & txt_FMonth.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text, txt_TDay.Text & "/" & txt_TMonth.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text, ReferencedDurationUnits.Minutes)
                    ElseIf Pref_DateTime = 1 Then
                        arr_temp = _Date.Date_Diff(txt_FMonth.Text & "/" & txt_FDay.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text, txt_TMonth.Text & "/" & txt_TDay.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text, ReferencedDurationUnits.Minutes)
                    End If
                ElseIf txt_RSec.Visible = True Then
                    If Pref_DateTime = 0 Then
                        arr_temp = _Date.Date_Diff(txt_FDay.Text & "/" & txt_FMonth.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text, txt_TDay.Text & "/" & txt_TMonth.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text, ReferencedDurationUnits.Seconds)
                    ElseIf Pref_DateTime = 1 Then
                        arr_temp = _Date.Date_Diff(txt_FMonth.Text & "/" & txt_FDay.Text & "/" & txt_FYear.Text & " " & txt_FHour.Text & ":" & txt_FMin.Text & ":" & txt_FSec.Text, txt_TMonth.Text & "/" & txt_TDay.Text & "/" & txt_TYear.Text & " " & txt_THour.Text & ":" & txt_TMin.Text & ":" & txt_TSec.Text, ReferencedDurationUnits.Seconds)
                    End If
                End If
                ' The four entries are written in day, hour, minute, second order whatever unit
                ' was requested, so the result boxes always receive arr_temp(0) to arr_temp(3).
                txt_RDay.Text = arr_temp(0)
                txt_RHour.Text = arr_temp(1)
                txt_RMin.Text = arr_temp(2)
                txt_RSec.Text = arr_temp(3)
            Else
                Set_Default_Values_FromTime()
                Set_Default_Values_ToTime()
                ' Both totals start at 0 as Double defaults, so if none of a side's boxes is
                ' visible that side counts as zero seconds.
                Dim temptime As Double
                If txt_tFDay.Visible = True And txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    ' Uses the same widest-visible-first cascade as the add/remove handler,
                    ' reading the tF boxes. The tT boxes below are totalled the same way.
                    temptime = CDbl(txt_tFDay.Text) * 3600 * 24 + CDbl(txt_tFHour.Text) * 3600 + CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                ElseIf txt_tFHour.Visible = True And txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    temptime = CDbl(txt_tFHour.Text) * 3600 + CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                ElseIf txt_tFMin.Visible = True And txt_tFSec.Visible = True Then
                    temptime = CDbl(txt_tFMin.Text) * 60 + CDbl(txt_tFSec.Text)
                ElseIf txt_tFSec.Visible = True Then
                    temptime = CDbl(txt_tFSec.Text)
                End If
                Dim tempsub As Double
                If txt_tTDay.Visible = True And txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    tempsub = CDbl(txt_tTDay.Text) * 3600 * 24 + CDbl(txt_tTHour.Text) * 3600 + CDbl(txt_tTMin.Text) * 60 + CDbl(txt_tTSec.Text)
                ElseIf txt_tTHour.Visible = True And txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    tempsub = CDbl(txt_tTHour.Text) * 3600 + CDbl(txt_tTMin.Text) * 60 + CDbl(txt_tTSec.Text)
                ElseIf txt_tTMin.Visible = True And txt_tTSec.Visible = True Then
                    tempsub = CDbl(txt_tTMin.Text) * 60 + CDbl(txt_tTSec.Text)
                ElseIf txt_tTSec.Visible = True Then
                    tempsub = CDbl(txt_tTSec.Text)
                End If

                ' The unit here follows the result boxes, not the tF or tT boxes, so inputs and
                ' result can be shown in different breakdowns.
                If txt_RDay.Visible = True And txt_RMin.Visible = True And txt_RHour.Visible = True And txt_RSec.Visible = True Then
                    ' The To total is passed negated alongside the From total. For example, From 1
                    ' h (3600) and To 30 min (1800) give the call Time_Diff(-1800, 3600, unit).
                    arr_temp = _Date.Time_Diff(-tempsub, temptime, ReferencedDurationUnits.Days)
                ElseIf txt_RMin.Visible = True And txt_RHour.Visible = True And txt_RSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(-tempsub, temptime, ReferencedDurationUnits.Hours)
                ElseIf txt_RMin.Visible = True And txt_RSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(-tempsub, temptime, ReferencedDurationUnits.Minutes)
                ElseIf txt_RSec.Visible = True Then
                    arr_temp = _Date.Time_Diff(-tempsub, temptime, ReferencedDurationUnits.Seconds)
                End If
                txt_RDay.Text = arr_temp(0)
                txt_RHour.Text = arr_temp(1)
                txt_RMin.Text = arr_temp(2)
                txt_RSec.Text = arr_temp(3)
            End If
        Catch ex As Exception
            ' Errors from either mode, including CDbl on non-numeric text, are shown here. The
            ' result boxes keep their old text when the failure comes before the assignments.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

End Class
