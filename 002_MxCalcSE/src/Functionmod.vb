''' <summary>
''' Supplies the calculator's numeric functions in three groups: statistics, tips and bitwise
''' operations. The statistics functions all read the shared Stat_Data array, with N_VAlUE giving
''' its count and MEAN feeding the deviation measures, so Stat_Data must be filled before any of
''' them is called. The tip functions take their operands as strings and convert them. The bitwise
''' functions read tbit to pick an 8, 16 or 32-bit width. The shift and rotate functions turn the
''' value into a base-2 string, zero-pad it to that width, move it char by char and parse it back.
''' </summary>
Module Functionmod
	Public Stat_Data() As Double   ' Array containing the statistical data
	Public MatrixValArray() As Double    ' Array holding values of the variables
	Public MatrixNameArray() As String   ' Array holding names of the variables
	Public ParserErrorString As String   ' Internal error message

	' Maximum values for different integer types.
	Const INT_MAXVALUE As Long = 4294967295
	Const CHAR_MAXVALUE As Long = 65535

	''' <summary>
	''' Module-wide counters: ShiftL_Bit uses i and j, and both rotate helpers use j, relying on the
	''' value j holds after an inner For loop ends.
	''' </summary>
	Private i As Double
	Private j As Double

#Region "    Statistics  "
	''' <summary>
	''' Population standard deviation: the squared distances from MEAN are divided by the count. For
	''' 2,4,4,4,5,5,7,9 the mean is 5, the squares sum to 32, and the result is sqrt(32/8) = 2.
	''' </summary>
	Public Function SD() As Double
		Dim i As Short
		Dim answer, variance As Double

		For i = 0 To N_VAlUE() - 1
			answer += PowFunc((Stat_Data(i) - MEAN), 2)
		Next i

		variance = answer / N_VAlUE()
		Return SqrtFunc(variance)
	End Function

	''' <summary>
	''' Sample form of SD, dividing by the count minus 1; the same data gives sqrt(32/7), about
	''' 2.138.
	''' </summary>
	Public Function SSD() As Double
		Dim i As Short
		Dim answer, variance As Double

		For i = 0 To N_VAlUE() - 1
			answer += PowFunc((Stat_Data(i) - MEAN), 2)
		Next i

		variance = answer / (N_VAlUE() - 1)
		Return SqrtFunc(variance)
	End Function

	Public Function MEAN() As Double
		Return SumX() / N_VAlUE()
	End Function

	''' <summary>
	''' Accumulates into the implicit return variable, which starts at 0.
	''' </summary>
	Public Function SumX() As Double
		Dim i As Short
		For i = 0 To N_VAlUE() - 1
			SumX += Stat_Data(i)
		Next i
	End Function

	Public Function SumX2() As Double
		Dim i As Short
		For i = 0 To N_VAlUE() - 1
			SumX2 += PowFunc(Stat_Data(i), 2)
		Next i
	End Function

	Public Function AVD() As Double
		Dim i As Short
		For i = 0 To N_VAlUE() - 1
			AVD += System.Math.Abs(Stat_Data(i) - MEAN)
		Next i
		Return (AVD / N_VAlUE())
	End Function

	''' <summary>
	''' Sum of squared deviations with no division; it is SD's numerator, 32 for the SD example.
	''' </summary>
	Public Function DSQ() As Double
		Dim i As Short
		For i = 0 To N_VAlUE() - 1
			DSQ += PowFunc((Stat_Data(i) - MEAN), 2)
		Next i
		Return DSQ
	End Function

	''' <summary>
	''' Geometric mean as the n-th root of the product, so 2 and 8 give 16^(1/2) = 4. A negative
	''' product under a fractional exponent yields NaN from the ^ operator.
	''' </summary>
	Public Function GM() As Double
		Dim i As Short
		Dim ans As Double = 1
		For i = 0 To N_VAlUE() - 1
			ans *= Stat_Data(i)
		Next i
		Return PowFunc(ans, 1 / N_VAlUE)
	End Function

	Public Function MIN_VAl() As Double
		Dim i As Short
		' Seeded with the first element so the scan needs no sentinel value.
		MIN_VAl = Stat_Data(0)
		For i = 0 To N_VAlUE() - 1
			If Stat_Data(i) < MIN_VAl Then
				MIN_VAl = Stat_Data(i)
			End If
		Next i
	End Function

	Public Function max_val() As Double 'maximum value
		Dim i As Short
		max_val = Stat_Data(0)
		For i = 0 To N_VAlUE() - 1
			If Stat_Data(i) > max_val Then max_val = Stat_Data(i)
		Next i
	End Function

	''' <summary>
	''' The count is the upper bound plus one, so every loop here runs over indexes 0 to count-1.
	''' </summary>
	Public Function N_VAlUE() As Double
		Return (UBound(Stat_Data) + 1)
	End Function

	Public Function Combination(ByVal n As Double, ByVal r As Double) As Double
		' Any n or r below 1, or r above n, returns 0. C(5,2) = 120/(2*6) = 10.
		If n < 1 Or r < 1 Or n < r Then
			Return 0
		ElseIf n = r Then
			Return 1
		Else
			Return fact(n) / (fact(r) * fact(n - r))
		End If
	End Function


	Public Function Permutation(ByVal n As Double, ByVal r As Double) As Double
		' Same guards as Combination; P(5,2) = 120/3! = 20.
		If (n) < 1 Or r < 1 Or n < r Then
			Return 0
		ElseIf n = r Then
			Return fact(n)
		Else
			Return fact(n) / fact(n - r)
		End If
	End Function

	Public Function fact(ByVal val_Renamed As Double) As Double
		Dim temp As Double
		Dim IsMinus As Boolean
		' The sign is set aside so the recursion runs on the absolute value; fact(-3) gives
		' -(3*2*1) = -6.
		If val_Renamed < 0 Then IsMinus = True
		' A fractional part makes the result 0, and because temp stays 0 the sign step below keeps
		' it 0.
		If System.Math.Abs(val_Renamed) - Int(System.Math.Abs(val_Renamed)) > 0 Then
			fact = 0
		ElseIf val_Renamed = 0 Or val_Renamed = 1 Then
			fact = 1
			Exit Function
		Else
			temp = System.Math.Abs(val_Renamed) * fact(System.Math.Abs(val_Renamed) - 1)
		End If
		If IsMinus = True Then
			fact = -temp
		Else
			fact = temp
		End If
	End Function

	Public Function Median() As Double
		' The middle positions of an ordered copy; Stat_Data keeps the order it was keyed in.
		' With 4 values, indexes 1 and 2 are averaged.
		Dim Sorted() As Double = Stat_Data.Clone()
		Array.Sort(Sorted)
		If N_VAlUE() Mod 2 = 0 Then
			Return (Sorted(Int(N_VAlUE() / 2)) + Sorted(Int(N_VAlUE() / 2) - 1)) / 2
		Else
			Return Sorted(Int(N_VAlUE() / 2))
		End If
	End Function

	Public Function Max_occuring() As Double
		Dim i, j As Short
		Dim count, max_No_occur As Short
		' Counts, for each entry, the other entries equal to it. The strict > keeps the first
		' value that reaches the top count, so 3,1,3,1 returns 3, and data with no repeats returns
		' the first element.
		Max_occuring = Stat_Data(0)
		For i = 0 To N_VAlUE() - 1
			For j = 0 To N_VAlUE() - 1
				If i <> j Then
					If Stat_Data(i) = Stat_Data(j) Then
						count += 1
					End If
				End If
			Next
			If count > max_No_occur Then
				max_No_occur = count
				Max_occuring = Stat_Data(i)
			End If
			count = 0
		Next
	End Function

	''' <summary>
	''' Standardizes with h, meu and sigma fixed at 1, 0 and 1, which leave the input unchanged. The
	''' lower bound -99 falls below doLeft's cutoff and gives 0, so the result equals doLeft(value).
	''' </summary>
	Public Function CalculateNornalDist(ByVal value As Double) As Double

		Dim z1 As Double
		Dim z2 As Double
		Const h As Double = 1
		Const RAD As Double = -99
		Dim sigma As Double = 1
		Dim meu As Double = 0
		z2 = RAD
		z1 = value

		z2 = h * z2
		z1 = h * z1
		meu = h * meu
		sigma = h * sigma

		z2 = (z2 - meu) / sigma
		z1 = (z1 - meu) / sigma


		Dim Ans As Double = doLeft(z1) - doLeft(z2)
		Return Ans
	End Function

	Public Function doLeft(ByVal z1 As Double) As Double

		Dim temp As Double = 1

		' Outside plus or minus 6.5 the area is taken as exactly 0 or 1, which also keeps the
		' series below from running on large z.
		If z1 < (-6.5) Then Return 0
		If z1 > 6.5 Then Return 1
		Dim sum As Double = 0, k As Double = 0, fac As Double = 1

		' Series in k whose term is (-1)^k z^(2k+1) / ((2k+1) 2^k k!) times the leading constant,
		' with fac carrying k!. It stops once a term's size is no larger than e^-23. Adding 0.5
		' afterwards turns the area from 0 to z into the area left of z.
		While Math.Abs(temp) > Math.Exp(-23)
			temp = 0.3989422804 * Math.Pow(-1, k) * Math.Pow(z1, k) / (2 * k + 1) / (Math.Pow(2, k)) * Math.Pow(z1, (k + 1)) / fac
			sum = sum + temp
			k = k + 1
			fac = fac * k
		End While
		sum = sum + 0.5
		If sum < 0.0000000001 Then sum = 0
		Return sum
	End Function


	'**********************************************************'
	'*
	' The Coefficients below are for the normal Dist function.
	'**********************************************************
	Public Function SNormInv(ByVal P As Double) As Double

		' Three bands of one rational approximation. The lower tail uses sqrt(-2 ln P), the middle
		' uses P - 0.5, and the upper tail mirrors the lower with 1 - P and negates. A P at or
		' outside 0 and 1 matches no band and returns 0.
		Dim x As Double
		Dim T As Double
		Dim r As Double
		Dim z As Double

		'Input Validation
		If P > 0 And P < 0.02425 Then
			r = -2 * Math.Log(P)
			x = SqrtFunc(r)
			z = (((((-0.0077848940024302954 * x + -0.3223964580411365) * x + -2.4007582771618381) * x + -2.5497325393437338) * x + 4.3746641414649678) * x + 2.9381639826987831) / ((((0.0077846957090414622 * x + 0.32246712907003984) * x + 2.445134137142996) * x + 3.7544086619074162) * x + 1)
		ElseIf P >= 0.02425 And P <= 0.97575 Then
			x = P - 0.5
			T = x * x
			z = (((((-39.696830286653757 * T + 220.94609842452141) * T + -275.92851044696868) * T + 138.357751867269) * T + -30.664798066147158) * T + 2.5066282774592392) * x / (((((-54.476098798224058 * T + 161.58583685804089) * T + -155.69897985988661) * T + 66.801311887719719) * T + -13.280681552885721) * T + 1)
		ElseIf P > 0.97575 And P < 1 Then
			r = -2 * Math.Log(1 - P)
			x = SqrtFunc(r)
			z = -(((((-0.0077848940024302954 * x + -0.3223964580411365) * x + -2.4007582771618381) * x + -2.5497325393437338) * x + 4.3746641414649678) * x + 2.9381639826987831) / ((((0.0077846957090414622 * x + 0.32246712907003984) * x + 2.445134137142996) * x + 3.7544086619074162) * x + 1)
		End If

		Return z
	End Function

	Public Function PowFunc(ByRef a As Double, ByRef b As Double) As Double
		Return a ^ b
	End Function

	Public Function SqrtFunc(ByRef a As Double) As Double
		' Square root as a half power, so a negative a yields NaN.
		Return a ^ 0.5
	End Function
#End Region	' Statistics

#Region "    Average  "

	Public Function Calculate_Tip(ByVal People As String, ByVal Percent As String, ByVal Amount As String) As Double
		Dim IndTip As Double = 0
		Dim TipAmount As Double
		' Returns the tip alone, rounded to 3 places; an amount of 100 at 15 percent gives 15.
		' CType on non-numeric text throws.
		TipAmount = (CType(Amount, Double) * CType(Percent, Double)) / 100

		IndTip = (CType(Amount, Double) / CType(People, Double)) + (TipAmount / CType(People, Double))

		Return Math.Round(TipAmount, 3)
	End Function

	Public Function Amount_Tip(ByVal People As String, ByVal Percent As String, ByVal Amount As String) As Double
		Dim IndTip As Double
		Dim TipAmount As Double
		TipAmount = (CDbl(Amount) * CDbl(Percent)) / 100

		' Each person's share of the amount plus the tip: 100 at 15 percent split 4 ways is 25 +
		' 3.75 = 28.75. Math.Round sends a midpoint to the even digit.
		IndTip = (CDbl(Amount) / CDbl(People)) + (TipAmount / CDbl(People))

		Return Math.Round(IndTip, 3)
	End Function

#End Region	' Average

#Region "    Conversion  "


	Public Function _AND(ByVal op1 As Double, ByVal op2 As Double) As Double
		' CType rounds each Double to the nearest Int64 before the bitwise operation, so 2.6 acts
		' as 3.
		Return CType(op1, Int64) And CType(op2, Int64)
	End Function

	Public Function _OR(ByVal op1 As Double, ByVal op2 As Double) As Double
		Return CType(op1, Int64) Or CType(op2, Int64)
	End Function

	Public Function _XOR(ByVal op1 As Double, ByVal op2 As Double) As Double
		Return CType(op1, Int64) Xor CType(op2, Int64)
	End Function

	Public Function _NAND(ByVal op1 As Double, ByVal op2 As Double) As Double
		' For a non-negative AND result x, Not gives -(x+1), and adding the width's power of 2
		' masks it into that width. With tbit 0, 12 And 10 is 8, Not 8 is -9, and 256 - 9 = 247. A
		' negative result is returned as plain Not, and a tbit outside 0 to 2 returns 0.
		If Not ((CType(op1, Int64) And CType(op2, Int64)) < 0) Then
			Select Case tbit
				Case 0
					Return &H100I + Not (CType(op1, Int64) And CType(op2, Int64))
				Case 1
					Return &H10000I + Not (CType(op1, Int64) And CType(op2, Int64))
				Case 2
					Return &H100000000 + Not (CType(op1, Int64) And CType(op2, Int64))
			End Select
		Else
			Return Not ((CType(op1, Int64) And CType(op2, Int64)))
		End If
	End Function

	Public Function _NOR(ByVal op1 As Double, ByVal op2 As Double) As Double
		' Same width handling as _NAND, applied to the OR result.
		If Not ((CType(op1, Int64) Or CType(op2, Int64)) < 0) Then
			Select Case tbit
				Case 0
					Return &H100I + Not (CType(op1, Int64) Or CType(op2, Int64))
				Case 1
					Return &H10000I + Not (CType(op1, Int64) Or CType(op2, Int64))
				Case 2
					Return &H100000000 + Not (CType(op1, Int64) Or CType(op2, Int64))
			End Select
		Else
			Return Not ((CType(op1, Int64) Or CType(op2, Int64)))
		End If
	End Function
	Public Function _MOD(ByVal op1 As Double, ByVal op2 As Double) As Double
		' VB Mod on Doubles keeps the dividend's sign, so -7 Mod 3 is -1.
		Return op1 Mod op2
	End Function
	Public Function _SHL(ByVal op1 As Long, ByVal op2 As Double) As Double
		' Bits pushed past the width are lost. With tbit 0, 200 shifted left 1 goes from 11001000
		' to 10010000, or 144.
		Return (Convert.ToInt64(ShiftL_Bit(Convert.ToString(op1, 2), op2), 2))
	End Function

	Private Function ShiftL_Bit(ByVal val As String, ByVal shift As Double) As String
		Select Case tbit
			Case 0
				' Padding happens only when the binary text is shorter than the width, so longer
				' text keeps its own length.
				If val.Length < 8 Then
					val = add_zeroes(val, 8) + val

				End If
			Case 1
				If val.Length < 16 Then
					val = add_zeroes(val, 16) + val
				End If
			Case 2
				If val.Length < 32 Then
					val = add_zeroes(val, 32) + val

				End If
		End Select

		Dim char_array() As Char = val.ToCharArray

		For i = 1 To shift
			For j = 0 To char_array.GetUpperBound(0) - 1
				char_array(j) = char_array(j + 1)
			Next
			' After the inner loop exits, j holds the last index, so this fills the vacated low
			' bit.
			char_array(j) = CType("0", Char)
		Next

		Dim ans As String
		For i = 0 To char_array.GetUpperBound(0)
			ans += char_array(i)
		Next
		Return ans
	End Function

	''' <summary>
	''' Returns only the padding, width minus the current length, and callers prepend it.
	''' </summary>
	Private Function add_zeroes(ByVal val As String, ByVal zero As Integer) As String
		Dim ans As String
		Dim i As Double
		For i = 1 To zero - val.Length
			ans += "0"
		Next
		Return ans
	End Function

	Public Function _SHR(ByVal op1 As Double, ByVal op2 As Double) As Double
		' Arithmetic right shift on Int64, so 20 >> 2 is 5 and negative values keep their sign.
		Return (CType(op1, Int64) >> op2)
	End Function

	Public Function _NOT(ByVal val As Double)
		Select Case tbit
			Case 0
				' Ones' complement within the width: with tbit 0, 5 gives 256 - 5 - 1 = 250.
				Return (&H100 - val - 1)

			Case 1
				Return (&H10000 - val - 1)

			Case 2
				Return (&H100000000 - val - 1)


		End Select
	End Function

	Public Function _CPL(ByVal val As Double)
		Select Case tbit
			Case 0
				' Two's complement within the width: with tbit 0, 5 gives 251.
				Return &H100 - val
			Case 1
				Return &H10000 - val
			Case 2
				Return &H100000000 - val
		End Select
	End Function
	Public Function _RTL(ByVal op1 As Long, ByVal op2 As Double) As Double
		Return (Convert.ToInt64(RotateL_Bit(Convert.ToString(op1, 2), op2), 2))
	End Function

	Private Function RotateL_Bit(ByVal val As String, ByVal rotatebit As Double)
		Select Case tbit
			Case 0
				' Unlike ShiftL_Bit this pads unconditionally; add_zeroes gives no zeros when the
				' text already fills the width.
				val = add_zeroes(val, 8) + val
			Case 1
				val = add_zeroes(val, 16) + val
			Case 2
				val = add_zeroes(val, 32) + val

		End Select
		Dim char_array() As Char = val.ToCharArray
		Dim ch1 As Char
		Dim i As Double
		For i = 1 To rotatebit

			For j = 0 To char_array.GetUpperBound(0) - 1
				' The first char is saved before it is overwritten and wraps to the end. With tbit
				' 0, 129 (10000001) rotated left 1 becomes 00000011, or 3.
				If j = 0 Then ch1 = char_array(j)
				char_array(j) = char_array(j + 1)
			Next
			char_array(j) = ch1
		Next

		Dim ans As String
		For i = 0 To char_array.GetUpperBound(0)
			ans += char_array(i)
		Next
		Return ans
	End Function

	Public Function _RTR(ByVal op1 As Long, ByVal op2 As Double) As Double
		Return (Convert.ToInt64(RotateR_Bit(Convert.ToString(op1, 2), op2), 2))
	End Function

	Private Function RotateR_Bit(ByVal val As String, ByVal rotatebit As Double)
		Select Case tbit
			Case 0
				val = add_zeroes(val, 8) + val
			Case 1
				val = add_zeroes(val, 16) + val
			Case 2
				val = add_zeroes(val, 32) + val

		End Select
		Dim char_array() As Char = val.ToCharArray
		Dim ch1 As Char
		Dim i As Double
		For i = 1 To rotatebit

			For j = char_array.GetUpperBound(0) To 1 Step -1

				' Saves the last char and shifts right. The Step -1 loop leaves j at 0, so the
				' saved char lands at the front; with tbit 0, 129 rotated right 1 becomes
				' 11000000, or 192.
				If j = char_array.GetUpperBound(0) Then ch1 = char_array(j)
				char_array(j) = char_array(j - 1)

			Next
			char_array(j) = ch1
		Next

		Dim ans As String
		For i = 0 To char_array.GetUpperBound(0)
			ans += char_array(i)
		Next
		Return ans
	End Function


#End Region	' Bitwise
End Module
