' Computes statistics over the shared values stack_stats, of which the first Val_N are used:
' moments, extremes, median, mode, means and deviations. It also provides combinatorics, the
' standard normal cumulative and inverse distributions, and tip splitting. Almost every
' calculation reports failure by setting the shared _Error flag and returning 0 instead of
' throwing, so callers must check _Error to tell a real zero from a failure. Intialize_Reg reads
' and updates a serial and a counter in the registry through the Get_Set_Serial and Get_Set_Count
' properties, and from them chooses App_State and which form Application.Run starts. The shared
' menu handlers set Category and open the matching form.
Imports System.Data.OleDb
Imports System.Math
Public Class FuncClass
    ''' <summary>
    ''' Per-person share written by Calculate_Tip and exposed through Amount_PerPerson; it is reset
    ''' to 0 at the start of each call, so a failed conversion leaves it at 0.
    ''' </summary>
    Dim Amt_PPerson As Double
    ''' <summary>
    ''' Population standard deviation, the square root of the summed squared deviations divided by
    ''' N. Mean() is recomputed on every pass. Example: values 2 and 4 give mean 3, total 2, and SD
    ''' = sqrt(2/2) = 1.
    ''' </summary>
    Public Function SD() As Double
        Dim x As Integer
        Dim total As Double
        Try
            For x = 0 To Val_N - 1
                total = total + Math.Pow(stack_stats(x) - Mean(), 2)
            Next
            ' With Val_N = 0 the loop runs no iterations, so this throw lands in Catch, which sets
            ' _Error and returns 0.
            If Val_N = 0 Then Throw New DivideByZeroException()
            SD = Math.Sqrt(total / Val_N)
        Catch
            _Error = True
            SD = 0
        End Try
    End Function
    ''' <summary>
    ''' Sample standard deviation, dividing by N - 1. The same values 2 and 4 give sqrt(2/1) ≈
    ''' 1.414.
    ''' </summary>
    Public Function SSD() As Double
        Dim x As Integer
        Dim total As Double
        Try
            For x = 0 To Val_N - 1
                total = total + Math.Pow(stack_stats(x) - Mean(), 2)
            Next
            ' A single value would divide by zero, so it is routed to the error path.
            If Val_N = 1 Then Throw New DivideByZeroException()
            SSD = Math.Sqrt(total / (Val_N - 1))
        Catch
            _Error = True
            SSD = 0
        End Try

    End Function
    ''' <summary>
    ''' SD, SSD, AVD and DSQ all call this inside their loops, so an empty set also flags _Error
    ''' through here.
    ''' </summary>
    Public Function Mean() As Double
        Try
            If Val_N = 0 Then Throw New DivideByZeroException()
            Mean = SumX() / Val_N
        Catch
            _Error = True
            Mean = 0
        End Try
    End Function
    ''' <summary>
    ''' On an empty set the loop is skipped and 0 is returned without setting _Error.
    ''' </summary>
    Public Function SumX() As Double
        Dim x As Integer
        Dim total As Double
        Try
            For x = 0 To Val_N - 1
                total += stack_stats(x)
            Next
            SumX = total

        Catch
            _Error = True
            SumX = 0
        End Try

    End Function
    Public Function SumX2() As Double
        Dim x As Integer
        Dim total As Double
        Try
            For x = 0 To Val_N - 1
                total = total + Math.Pow(stack_stats(x), 2)
            Next
            SumX2 = total
        Catch
            _Error = True
            SumX2 = 0
        End Try

    End Function
    ''' <summary>
    ''' Mean absolute deviation. Example: values 1 and 3 give mean 2, total |−1| + |1| = 2, and AVD
    ''' = 2 / 2 = 1.
    ''' </summary>
    Public Function AVD() As Double
        Dim x As Integer
        Dim total As Double
        Try
            For x = 0 To Val_N - 1
                total = total + Math.Abs(stack_stats(x) - Mean())
            Next
            If Val_N = 0 Then Throw New DivideByZeroException()
            AVD = total / Val_N
        Catch
            _Error = True
            AVD = 0
        End Try
    End Function
    ''' <summary>
    ''' Sum of squared deviations without division, equal to SD squared times N.
    ''' </summary>
    Public Function DSQ() As Double
        Dim x As Integer
        Dim total As Double
        Try
            For x = 0 To Val_N - 1
                total = total + Math.Pow(stack_stats(x) - Mean(), 2)
            Next
            DSQ = total
        Catch
            _Error = True
            DSQ = 0
        End Try

    End Function
    ''' <summary>
    ''' Product of all values raised to 1/N. Example: 2 and 8 give 16^(1/2) = 4. A negative product
    ''' with an even N makes Math.Pow return NaN.
    ''' </summary>
    Public Function GM() As Double
        Dim x As Integer
        Dim total As Double
        Try
            total = 1

            For x = 0 To Val_N - 1
                total = total * stack_stats(x)
            Next
            GM = Math.Pow(total, (1 / Val_N))
        Catch
            _Error = True
            GM = 0
        End Try

    End Function
    Public Function MIN_VAl() As Double
        Dim x As Integer
        Dim ans As Double
        Try
            ' Seeding with the first element lets the loop replace it only when a smaller value
            ' appears; MAX_VAL does the same for larger values.
            ans = stack_stats(0)
            For x = 0 To Val_N - 1
                If stack_stats(x) < ans Then
                    ans = stack_stats(x)
                End If
            Next
            MIN_VAl = ans
        Catch
            _Error = True
            MIN_VAl = 0
        End Try
    End Function
    Public Function MAX_VAL() As Double
        Dim x As Integer
        Dim ans As Double
        Try
            ans = stack_stats(0)
            For x = 0 To Val_N - 1
                If stack_stats(x) > ans Then
                    ans = stack_stats(x)
                End If
            Next
            MAX_VAL = ans
        Catch
            _Error = True
            MAX_VAL = 0
        End Try
    End Function
    Public Function N_VAlUE() As Double
        Return Val_N
    End Function
    ''' <summary>
    ''' Returns 0 with _Error set when n or r is below 1 or r exceeds n, so r = 0 is rejected.
    ''' Example: n = 5, r = 2 gives 120 / (2 * 6) = 10.
    ''' </summary>
    Public Function Combination(ByVal n As Double, ByVal r As Double) As Double
        Try

            If n < 1 Or r < 1 Or n < r Then
                _Error = True
                Return (0)
            End If
            If n = r Then
                Return (1)
            End If

            Combination = fact(n) / (fact(r) * fact(n - r))
        Catch
            _Error = True
            Combination = 0
        End Try
    End Function
    ''' <summary>
    ''' Same input rules as Combination. Example: n = 5, r = 2 gives 120 / 6 = 20, and n = r returns
    ''' n!.
    ''' </summary>
    Public Function Permutation(ByVal n As Double, ByVal r As Double) As Double

        Try

            If n < 1 Or r < 1 Or n < r Then
                _Error = True
                Return (0)
            End If
            If n = r Then
                Return (fact(n))
            End If

            Permutation = fact(n) / (fact(n - r))
        Catch
            _Error = True
            Permutation = 0
        End Try
    End Function

    ''' <summary>
    ''' Recursive factorial on doubles. A negative whole number returns the negated factorial of its
    ''' absolute value, for example -3 gives -6. Large inputs overflow to Infinity rather than
    ''' throwing.
    ''' </summary>
    Public Function fact(ByVal val As Double) As Double
        Dim bolNegate As Boolean

        Try
            If val < 0 Then
                bolNegate = True
            End If

            ' Any fractional part, such as 2.5, is rejected with _Error.
            If (Math.Abs(val) - Math.Floor(Math.Abs(val))) > 0 Then
                _Error = True
                fact = 0
                Exit Function
            End If


            If val = 0 Or val = 1 Then
                fact = 1
                Exit Function
            Else
                Dim lngResult As Double

                ' The recursion always receives a non-negative argument, so the sign is applied
                ' only once, at the outermost call.
                lngResult = Math.Abs(val) * fact(Math.Abs(val) - 1)

                If bolNegate Then
                    fact = -lngResult
                    Exit Function
                End If

                fact = lngResult
                Exit Function
            End If
        Catch
            _Error = True
            fact = 0
        End Try

    End Function
    ''' <summary>
    ''' Takes the middle element or elements in stored order, so the result is the median only when
    ''' stack_stats is sorted. Example: N = 4 averages indices 2 and 1, and N = 5 returns index 2.
    ''' </summary>
    Public Function Median() As Double
        Try
            If Val_N Mod 2 = 0 Then
                Return (stack_stats(CInt(Math.Floor(Val_N / 2))) + stack_stats(CInt(Math.Floor(Val_N / 2) - 1))) / 2
            End If
            Return stack_stats(CInt(Math.Floor(Val_N / 2)))
        Catch
            _Error = True
            Median = 0
        End Try
    End Function
    ''' <summary>
    ''' Counts, for each position, the equal values at other positions. The strict greater-than
    ''' keeps the first value to reach the highest count. Example: 3, 5, 5, 3 returns 3. If all
    ''' values are distinct, the count stays 0 and stack_stats(0) is returned.
    ''' </summary>
    Public Function Max_occuring() As Double
        Dim count As Integer
        Dim i, j As Integer
        Dim ans As Double
        Dim maxCount As Integer
        Try
            ans = stack_stats(0)
            For i = 0 To Val_N - 1
                For j = 0 To Val_N - 1
                    If i <> j Then
                        If stack_stats(i) = stack_stats(j) Then
                            count += 1
                        End If
                    End If
                Next
                If count > maxCount Then
                    maxCount = count
                    ans = stack_stats(i)
                End If
                count = 0
            Next
            Max_occuring = ans

        Catch
            _Error = True
            Max_occuring = 0
        End Try

    End Function
    ' The min and max values of x
    Public Function CalculateNornalDist(ByVal val As Double) As Double
        Try

            ' With mu 0 and sigma 1, the standardizing steps leave both ends unchanged, and
            ' doLeft(-99) returns 0, so the result is just doLeft(val).
            Dim xmin As Double = -99
            Dim xmax As Double
            Dim sigma As Double = 1
            Dim mu As Double = 0

            xmax = val

            'standardize endpoints
            xmin = xmin * 1
            xmax = xmax * 1
            mu = mu * 1
            sigma = sigma * 1
            xmin = (xmin - mu) / sigma
            xmax = (xmax - mu) / sigma

            'calculate probability
            Dim probability As Double = doLeft(xmax) - doLeft(xmin)

            Return probability
        Catch ex As Exception
            _Error = True
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Cumulative standard normal probability up to z1, computed as 0.5 plus a series for the area
    ''' between 0 and z1. Inputs beyond ±6.5 are clamped to 0 or 1.
    ''' </summary>
    Public Function doLeft(ByVal z1 As Double) As Double

        Try

            'initialize variables
            Dim i As Double = 1
            Dim Total_areas As Double = 0
            Dim c1 As Double = 0
            Dim area As Double = 1
            Dim n As Double = 0

            If z1 < -6.5 Then
                Return 0
            ElseIf z1 > 6.5 Then
                Return 1
            Else
                ' Each term is a constant times (−1)^n z^(2n+1) / ((2n+1) 2^n n!), with i holding
                ' n! as n increases. The loop stops once a term's size falls to e^-23. At z1 = 0
                ' the first term is 0, so the result is exactly 0.5.
                While (Math.Abs(area) > Math.Exp(-23))
                    area = 0.3989422804 * Math.Pow(-1, n) * Math.Pow(z1, n) / (2 * n + 1) / (Math.Pow(2, n)) * (Math.Pow(z1, (n + 1))) / i
                    'increment
                    Total_areas += area
                    n += 1
                    i *= n
                End While
                Total_areas += 0.5
                ' Tiny positive totals from the series are flushed to 0.
                If Total_areas < 0.0000000001 Then Total_areas = 0

            End If
            Return Total_areas
        Catch ex As Exception
            _Error = True
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Inverse of the standard normal cumulative function, using a piecewise rational
    ''' approximation. A central formula covers pLow to pHigh, and tail formulas in q = sqrt(-2 ln
    ''' p) cover the regions outside it.
    ''' </summary>
    Public Function SNormInv(ByVal p As Double) As Double
        Try

            Const a1 As Double = -39.69683028665376
            Const a2 As Double = 220.9460984245205
            Const a3 As Double = -275.9285104469687
            Const a4 As Double = 138.357751867269
            Const a5 As Double = -30.66479806614716
            Const a6 As Double = 2.506628277459239

            Const b1 As Double = -54.47609879822406
            Const b2 As Double = 161.5858368580409
            Const b3 As Double = -155.6989798598866
            Const b4 As Double = 66.80131188771972
            Const b5 As Double = -13.28068155288572

            Const c1 As Double = -0.007784894002430293
            Const c2 As Double = -0.3223964580411365
            Const c3 As Double = -2.400758277161838
            Const c4 As Double = -2.549732539343734
            Const c5 As Double = 4.374664141464968
            Const c6 As Double = 2.938163982698783

            Const d1 As Double = 0.007784695709041462
            Const d2 As Double = 0.3224671290700398
            Const d3 As Double = 2.445134137142996
            Const d4 As Double = 3.754408661907416

            Const pLow As Double = 0.02425
            Const pHigh As Double = 1 - pLow
            Dim q As Double
            Dim r As Double
            If p > 0 AndAlso p < pLow Then
                q = Math.Sqrt(-2 * Math.Log(p))
                Return (((((c1 * q + c2) * q + c3) * q + c4) * q + c5) * q + c6) / ((((d1 * q + d2) * q + d3) * q + d4) * q + 1)
            End If
            If p >= pLow AndAlso p <= pHigh Then
                q = p - 0.5
                r = q * q
                Return (((((a1 * r + a2) * r + a3) * r + a4) * r + a5) * r + a6) * q / (((((b1 * r + b2) * r + b3) * r + b4) * r + b5) * r + 1)
            End If
            ' The upper tail reuses the lower-tail formula on 1 - p and negates it, using the
            ' distribution's symmetry. p = 0.5 falls in the central branch and gives q = 0, so the
            ' result is 0.
            If p > pHigh AndAlso p < 1 Then
                q = Math.Sqrt(-2 * Math.Log(1 - p))
                Return -(((((c1 * q + c2) * q + c3) * q + c4) * q + c5) * q + c6) / ((((d1 * q + d2) * q + d3) * q + d4) * q + 1)
            End If
            ' Reached for p ≤ 0 or p ≥ 1, including the endpoints, which end up as 0 with _Error
            ' set.
            Throw New ArgumentOutOfRangeException()
        Catch ex As Exception
            _Error = True
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' The tip is amount × percent / 100, and the per-person share is (amount + tip) / people.
    ''' Example: 100, 15 and 4 give a tip of 15 and a share of 28.75. Conversion failures are not
    ''' caught. A people value of "0" yields Infinity from the double division.
    ''' </summary>
    Public Function Calculate_Tip(ByVal People As String, ByVal Percent As String, ByVal Amount As String) As Double
        Amt_PPerson = 0
        Dim Tip As Double
        Tip = CType(Amount, Double) * CType(Percent, Double) / 100
        Amt_PPerson = CType(Amount, Double) / CType(People, Double) + Tip / CType(People, Double)
        Return Tip
    End Function
    Public ReadOnly Property Amount_PerPerson() As Double
        Get
            Return Amt_PPerson
        End Get
    End Property
    ''' <summary>
    ''' Both the getter and Get_Set_Count read through the shared strreturnVal, so the value
    ''' returned is whatever the registry call left in it.
    ''' </summary>
    Public Property Get_Set_Serial() As String
        Get
            registry.GetStringValue("dorsaTor", "MXSerial31", strreturnVal)
            Return strreturnVal
        End Get
        Set(ByVal Value As String)
            registry.SetValueString("dorsaTor", "MXSerial31", Value)
        End Set
    End Property
    Public Property Get_Set_Count() As String
        Get
            registry.GetStringValue("dorsaTor", "MXCnt31", strreturnVal)
            Return strreturnVal
        End Get
        Set(ByVal Value As String)
            registry.SetValueString("dorsaTor", "MXCnt31", Value)
        End Set
    End Property
    ''' <summary>
    ''' Reads the serial and count; in the else branch it advances a two-digit field and the count
    ''' together. Mid(s, Len - 3, 2) is the fourth- and third-last characters. Application.Run
    ''' blocks until the chosen form closes.
    ''' </summary>
    Public Sub Intialize_Reg()
        Dim count As String
        result = registry.CreateKey("dorsaTor")
        strserial = Get_Set_Serial()
        strserial = Return_String(strserial)
        count = Get_Set_Count()
        count = Return_String(count)
        ' A count equal to the fixed marker string skips the counting path. App_State becomes 2
        ' only when the embedded field reads 99.
        If StrComp(count, "C0DElNSTALED") = 0 Then
            If CType(Mid(strserial, (Len(strserial) - 3), 2), Integer) = 99 Then
                App_State = 2
                obj_main1 = New MxCalcSE()
                Fit_WorkArea(obj_main1)
                Application.Run(obj_main1)
            End If
        Else
            If Len(strserial) < 15 Then
                ' Each date and time part plus 10 is two digits, so the serial has 19 characters
                ' and ends "00" plus the minute, which makes the field 00, matching the new count
                ' "0".
                strserial = "13100" & CType(Month(Date.Today) + 10, String) & CType(DateAndTime.Day(Date.Today) + 10, String) & CType(Month(Date.Today) + 10, String) & CType(Second(Date.Now) + 10, String) & CType(Hour(Date.Now) + 10, String) & "00" & CType(Minute(Date.Now) + 10, String)
                count = "0"
                strdbPath = AppPath()
                result = registry.CreateValueString("dorsaTor", "MXSerial31", strserial)
                result = registry.CreateValueString("dorsaTor", "MXPath31", strdbPath)
                result = registry.CreateValueString("dorsaTor", "MXCnt31", count)
                result = registry.CreateValueString("dorsaTor", "MXDt31", CStr(Date.Today))
            End If
            ' The field is advanced only while it equals the count. Example: a serial ending
            ' "0045" with count "0" becomes "0145", and the count becomes "1". A result of one
            ' digit is padded with "0" to keep two characters.
            If CType(Mid(strserial, (Len(strserial) - 3), 2), Integer) = CType(count, Integer) Then
                If Len(CStr(CType(Mid(strserial, Len(strserial) - 3, 2), Integer) + 1)) = 1 Then
                    strserial = Mid(strserial, 1, Len(strserial) - 4) & "0" & CType(Mid(strserial, (Len(strserial) - 3), 2), Integer) + 1 & Mid(strserial, (Len(strserial) - 1), 2)
                Else
                    strserial = Mid(strserial, 1, Len(strserial) - 4) & CType(Mid(strserial, (Len(strserial) - 3), 2), Integer) + 1 & Mid(strserial, (Len(strserial) - 1), 2)
                End If
                Get_Set_Serial = strserial
                Get_Set_Count = CStr(CType(count, Integer) + 1)
            End If
            ' Both the count and the field must stay below 16 for the main form (App_State 0);
            ' otherwise App_State becomes 1 and the license form runs. With the field and count in
            ' step, the sixteenth pass reaches 16.
            If CType(Get_Set_Count(), Integer) < 16 And CType(Mid(strserial, (Len(strserial) - 3), 2), Integer) < 16 Then
                App_State = 0
                obj_main1 = New MxCalcSE()
                Fit_WorkArea(obj_main1)
                Application.Run(obj_main1)
            Else
                App_State = 1
                obj_Lic = New frmLicense()
                obj_Lic.Show()
                Application.Run(obj_Lic)
            End If

        End If
    End Sub
    Public Shared Sub mnu_Graph_Click()

    End Sub
    ''' <summary>
    ''' Category selects the active mode before the form is sized to the work area and shown; the
    ''' solver and date-time handlers follow the same order.
    ''' </summary>
    Public Shared Sub mnu_Currency_Click()
        Category = 8
        obj_Currency = New Webmoney()
        Fit_WorkArea(obj_Currency)
        obj_Currency.Show()
    End Sub

    Public Shared Sub mnu_Preferences_Click()

        obj_Pref = New Preferences()
        obj_Pref.Show()
    End Sub

    Public Shared Sub mnu_Contents_Click()

    End Sub

    Public Shared Sub mnu_Solver_Click()
        Category = 9
        obj_Solver = New Equation_Solver()
        Fit_WorkArea(obj_Solver)
        obj_Solver.Show()
    End Sub

    ''' <summary>
    ''' Chooses the About form when App_State is 2 and the license form otherwise. Any exception is
    ''' swallowed.
    ''' </summary>
    Public Shared Sub mnu_register_Click()
        Try
            If App_State = 2 Then

                obj_About = New frmAbout()
                obj_About.Show()
            Else
                obj_Lic = New frmLicense()
                obj_Lic.Show()
            End If


        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub mnu_DateTime_Click()
        Category = 10
        obj_DateTime = New Date_Time()
        Fit_WorkArea(obj_DateTime)
        obj_DateTime.Show()
    End Sub
End Class
