Imports DotNetMatrix.GeneralMatrix
Imports System.Globalization.CultureInfo
Imports System.Globalization
''' <summary>
''' Date strings are parsed and formatted with the invariant culture, so the layout does not depend
''' on the device's regional settings. Each function swallows exceptions, so failed parsing or
''' conversion returns Nothing or 0.
''' </summary>
Public Class cls_Date
    Private arr_temp() As String
    Dim myDTFI As DateTimeFormatInfo = New CultureInfo("en-US", True).DateTimeFormat
    Dim temp_date1, temp_date2 As Date
    Dim Invc As CultureInfo = CultureInfo.InvariantCulture
    Dim nfi As NumberFormatInfo = CType(Invc.GetFormat(GetType(NumberFormatInfo)), NumberFormatInfo)
    Dim dfi As DateTimeFormatInfo = CType(Invc.GetFormat(GetType(DateTimeFormatInfo)), DateTimeFormatInfo)

    Function Todays_date() As String()
        Try
            ' Now is the device's local time.
            Todays_date = Format_date(Now)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns six strings: month, day, year, 24-hour hour, minute and second. For example,
    ''' 03:07:09 PM gives hour "15" and 12:30:00 AM gives hour "00".
    ''' </summary>
    Private Function Format_date(ByVal date1 As Date) As String()
        Try
            Dim dt As String = date1.ToString("MM/dd/yyyy hh:mm:ss tt", dfi) ' convert dt to string for formating
            ' Split with no arguments breaks on whitespace, giving the date, the time and the
            ' AM/PM designator.
            Dim dtArray() As String = dt.Split                               ' split to an array
            Dim tarray() As String = Split(dtArray(0), dfi.DateSeparator)    ' split the date into array
            Dim marray() As String = Split(dtArray(1), dfi.TimeSeparator)    ' split the time into array
            ' hh is a 12-hour value, so 12 AM becomes 00. 12 PM stays 12 because only hours below
            ' 12 get 12 added.
            If dtArray(2) = "AM" And marray(0) = "12" Then
                marray(0) = "00"                                          ' reset AM if it is 12
            ElseIf dtArray(2) = "PM" And CDbl(marray(0)) < 12 Then        ' convert to military if PM
                marray(0) = CStr(CInt(marray(0)) + 12)
            End If
            ' Grows the array from 3 to 6 elements.
            ReDim Preserve tarray(tarray.Length + marray.Length - 1)    ' resize the date array 
            ' The start index is marray.Length, which is 3 and equals the number of date parts, so
            ' the time fills elements 3 to 5.
            marray.CopyTo(tarray, marray.Length)                        ' copy the time into the date array
            Format_date = tarray
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Returns date1 minus date2 in whole seconds, negative when date1 is earlier. The result is 0
    ''' if either string fails to parse.
    ''' </summary>
    Private Function Calc_Date_Difference(ByVal date1 As String, ByVal date2 As String) As Double
        Try
            temp_date1 = Convert.ToDateTime(date1, dfi)
            temp_date2 = Convert.ToDateTime(date2, dfi)
            Calc_Date_Difference = DateDiff(DateInterval.Second, temp_date2, temp_date1)
        Catch ex As Exception
            ex.Message.ToString()
        End Try
    End Function
    Function Sub_Date(ByVal date1 As String, ByVal sec As Double) As String()
        Try
            Dim tdate As Date = Convert.ToDateTime(date1, dfi)
            ' sec may be fractional. A result outside the DateTime range throws, so the function
            ' returns Nothing.
            Sub_Date = Format_date(tdate.AddSeconds(-sec))
        Catch ex As Exception
        End Try
    End Function
    Function Add_Date(ByVal date1 As String, ByVal sec As Double) As String()
        Try
            Dim tdate As Date = Convert.ToDateTime(date1, dfi)
            Add_Date = Format_date(tdate.AddSeconds(sec))
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns English three-letter names whatever the device culture is.
    ''' </summary>
    Function Get_Day(ByVal date1 As String) As String
        Try
            temp_date1 = Convert.ToDateTime(date1, dfi)
            Select Case temp_date1.DayOfWeek
                Case DayOfWeek.Sunday
                    Get_Day = "Sun"
                Case DayOfWeek.Monday
                    Get_Day = "Mon"
                Case DayOfWeek.Tuesday
                    Get_Day = "Tue"
                Case DayOfWeek.Wednesday
                    Get_Day = "Wed"
                Case DayOfWeek.Thursday
                    Get_Day = "Thu"
                Case DayOfWeek.Friday
                    Get_Day = "Fri"
                Case DayOfWeek.Saturday
                    Get_Day = "Sat"
            End Select
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' index picks the largest unit: 0 for days, 1 for hours, 2 for minutes, 3 for seconds, and
    ''' larger units stay 0. For example, 90061 seconds gives 1,1,1,1 with index 0 and 0,25,1,1 with
    ''' index 1. The \ operator truncates toward zero and Mod keeps the dividend's sign, so every
    ''' part has one sign and Math.Abs makes the order of the two dates irrelevant.
    ''' </summary>
    Function Date_Diff(ByVal date1 As String, ByVal date2 As String, ByVal index As Integer) As String()
        Try
            Dim temp As Double = Calc_Date_Difference(date1, date2)
            Dim day, hr, min, sec As Double
            Select Case index
                Case 0
                    ReDim arr_temp(3)
                    day = CDbl(temp) \ 86400        ' number of days
                    day = day - (day - Math.Floor(day))
                    temp = (CDbl(temp) Mod 86400)      'temp mod number of days
                    hr = CDbl(temp) \ 3600          ' number of hours
                    hr = hr - (hr - Math.Floor(hr))
                    temp = (CDbl(temp) Mod 3600)    'temp mod number of hours
                    min = CDbl(temp) \ 60           ' number of minutes
                    min = min - (min - Math.Floor(min))
                    sec = (CDbl(temp) Mod 60)       ' number of seconds
                Case 1
                    hr = CDbl(temp) \ 3600          ' number of hours
                    hr = hr - (hr - Math.Floor(hr))
                    temp = (CDbl(temp) Mod 3600)    'temp mod number of hours
                    min = CDbl(temp) \ 60           ' number of minutes
                    min = min - (min - Math.Floor(min))
                    sec = (CDbl(temp) Mod 60)       ' number of seconds
                Case 2
                    min = CDbl(temp) \ 60           ' number of minutes
                    min = min - (min - Math.Floor(min))
                    sec = (CDbl(temp) Mod 60)       ' number of seconds
                Case 3
                    sec = temp
            End Select
            ' ReDim allocates a new array, so an array returned by an earlier call is not changed
            ' by this one.
            ReDim arr_temp(3)
            arr_temp(0) = CStr(Math.Abs(day))    ' return day
            arr_temp(1) = CStr(Math.Abs(hr))     ' return hour
            arr_temp(2) = CStr(Math.Abs(min))    ' return minutes
            arr_temp(3) = CStr(Math.Abs(sec))    ' return seconds
            Date_Diff = arr_temp
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Gives the same breakdown as Date_Diff for a seconds count supplied directly. With index 3
    ''' any fractional part is kept.
    ''' </summary>
    Function Intreval_Calc(ByVal tot_seconds As Double, ByVal index As Integer) As String()
        Try
            Dim day, hr, min, sec As Double
            Select Case index
                Case 0
                    ReDim arr_temp(3)
                    day = (CDbl(tot_seconds) - (CDbl(tot_seconds) Mod 86400)) / 86400        ' number of days
                    day = day - (day - Math.Floor(day))
                    tot_seconds = (CDbl(tot_seconds) Mod 86400)      'temp mod number of days
                    hr = (CDbl(tot_seconds) - (CDbl(tot_seconds) Mod 3600)) / 3600          ' number of hours
                    hr = hr - (hr - Math.Floor(hr))
                    tot_seconds = (CDbl(tot_seconds) Mod 3600)    'temp mod number of hours
                    min = (CDbl(tot_seconds) - (CDbl(tot_seconds) Mod 60)) / 60           ' number of minutes
                    min = min - (min - Math.Floor(min))
                    sec = (CDbl(tot_seconds) Mod 60)       ' number of seconds
                Case 1
                    hr = (CDbl(tot_seconds) - (CDbl(tot_seconds) Mod 3600)) / 3600          ' number of hours
                    hr = hr - (hr - Math.Floor(hr))
                    tot_seconds = (CDbl(tot_seconds) Mod 3600)    'temp mod number of hours
                    min = (CDbl(tot_seconds) - (CDbl(tot_seconds) Mod 60)) / 60           ' number of minutes
                    min = min - (min - Math.Floor(min))
                    sec = (CDbl(tot_seconds) Mod 60)       ' number of seconds
                Case 2
                    min = (CDbl(tot_seconds) - (CDbl(tot_seconds) Mod 60)) / 60           ' number of minutes
                    min = min - (min - Math.Floor(min))
                    sec = (CDbl(tot_seconds) Mod 60)       ' number of seconds
                Case 3
                    sec = tot_seconds
            End Select
            ReDim arr_temp(3)
            arr_temp(0) = CStr(Math.Abs(day))    ' return day
            arr_temp(1) = CStr(Math.Abs(hr))     ' return hour
            arr_temp(2) = CStr(Math.Abs(min))    ' return minutes
            arr_temp(3) = CStr(Math.Abs(sec))    ' return seconds
            Intreval_Calc = arr_temp

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Adds sec1 and sec2 rather than subtracting them. CDbl reads the strings with the current
    ''' culture, unlike the invariant date parsing. With index 3, a total above Int32.MaxValue
    ''' overflows CInt and the result is Nothing.
    ''' </summary>
    Function Time_Diff(ByVal sec1 As String, ByVal sec2 As String, ByVal index As Integer) As String()
        Try
            Dim temp As Double = CDbl(sec2) + CDbl(sec1)
            Dim day, hr, min, sec As Integer
            Select Case index
                Case 0
                    ReDim arr_temp(3)
                    day = CInt(CDbl(temp) \ 86400)        ' number of days
                    temp = (CDbl(temp) Mod 86400)      'temp mod number of days
                    hr = CInt(CDbl(temp) \ 3600)   ' number of hours
                    temp = (CDbl(temp) Mod 3600)    'temp mod number of hours
                    min = CInt(temp \ 60)           ' number of minutes
                    sec = CInt(CDbl(temp) Mod 60)       ' number of seconds
                Case 1
                    hr = CInt(temp \ 3600)   ' number of hours
                    temp = (CDbl(temp) Mod 3600)    'temp mod number of hours
                    min = CInt(temp \ 60)           ' number of minutes
                    sec = CInt(CDbl(temp) Mod 60)       ' number of seconds
                Case 2
                    min = CInt(temp \ 60)           ' number of minutes
                    sec = CInt(CDbl(temp) Mod 60)       ' number of seconds
                Case 3
                    sec = CInt(CDbl(temp))       ' number of seconds
            End Select
            ReDim arr_temp(3)
            arr_temp(0) = CStr(Math.Abs(day))    ' return day
            arr_temp(1) = CStr(Math.Abs(hr))     ' return hour
            arr_temp(2) = CStr(Math.Abs(min))    ' return minutes
            arr_temp(3) = CStr(Math.Abs(sec))    ' return seconds
            Time_Diff = arr_temp
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Gives the same Integer breakdown for a single seconds value.
    ''' </summary>
    Function Time_Diff(ByVal sec1 As String, ByVal index As Integer) As String()
        Try
            Dim temp As Double = CDbl(sec1)
            Dim day, hr, min, sec As Integer
            Select Case index
                Case 0
                    ReDim arr_temp(3)
                    day = CInt(CDbl(temp) \ 86400)        ' number of days
                    temp = (CDbl(temp) Mod 86400)      'temp mod number of days
                    hr = CInt(CDbl(temp) \ 3600)   ' number of hours
                    temp = (CDbl(temp) Mod 3600)    'temp mod number of hours
                    min = CInt(temp \ 60)           ' number of minutes
                    sec = CInt(CDbl(temp) Mod 60)       ' number of seconds
                Case 1
                    hr = CInt(temp \ 3600)   ' number of hours
                    temp = (CDbl(temp) Mod 3600)    'temp mod number of hours
                    min = CInt(temp \ 60)           ' number of minutes
                    sec = CInt(CDbl(temp) Mod 60)       ' number of seconds
                Case 2
                    min = CInt(temp \ 60)           ' number of minutes
                    sec = CInt(CDbl(temp) Mod 60)       ' number of seconds
                Case 3
                    sec = CInt(CDbl(temp))       ' number of seconds
            End Select
            ReDim arr_temp(3)
            arr_temp(0) = CStr(Math.Abs(day))    ' return day
            arr_temp(1) = CStr(Math.Abs(hr))     ' return hour
            arr_temp(2) = CStr(Math.Abs(min))    ' return minutes
            arr_temp(3) = CStr(Math.Abs(sec))    ' return seconds
            Time_Diff = arr_temp
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' An empty, "0" or "00" month means the current month, and a year shorter than four characters
    ''' means the current year. A month outside 1 to 12 matches no case and returns 0, and
    ''' non-numeric input also returns 0.
    ''' </summary>
    Function Max_Days(ByVal month As String, ByVal year As String) As Integer
        Try
            Dim mn, yr As Integer
            If month = "" Or month = "0" Or month = "00" Then
                mn = Now.Month
            Else
                mn = CInt(month)
            End If
            If year = "" Or year.Length < 4 Then
                yr = Now.Year
            Else
                yr = CInt(year)
            End If
            Select Case mn
                Case 1, 3, 5, 7, 8, 10, 12
                    Max_Days = 31
                Case 2
                    ' February length follows the Gregorian leap-year rule for yr.
                    If System.DateTime.IsLeapYear(yr) Then
                        Max_Days = 29
                    Else
                        Max_Days = 28
                    End If
                Case 4, 6, 9, 11
                    Max_Days = 30
            End Select
        Catch ex As Exception
        End Try
    End Function
End Class
''' <summary>
''' The unit of a duration: the index that Intreval_Calc, Time_Diff and Date_Diff take.
''' </summary>
Public Enum ReferencedDurationUnits
    Days = 0
    Hours = 1
    Minutes = 2
    Seconds = 3
End Enum
