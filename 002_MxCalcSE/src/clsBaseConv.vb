Public Class clsBaseConv

    ''' <summary>
    ''' Me.i and Me.j are shared by every method here. The public methods call each helper before
    ''' starting their own Me.i loop, so no counter is overwritten mid-loop.
    ''' </summary>
    Private i As Integer
    Private j As Integer
    Private Const INT_MAXVALUE As Long = 4294967295
    Private Const CHAR_MAXVALUE As Long = 65535
    Private Const LONG_MAXVALUE As Long = 9223372036854775807

    ' 0 Dec
    ' 1 Bin
    ' 2 Hex
    ' 3 Oct
    ''' <summary>
    ''' Separerar värde och basväxling
    ''' </summary>
    ''' <param name="txtval">Inkommande string som ska parsas</param>
    Public Sub parse_string(ByVal txtval As String)
        ' Splits the input into alternating tokens. Runs of 0-9 and upper-case A-F become values
        ' flagged "1" in arr1, and every other run becomes an operator flagged "0". For "12+3",
        ' arr_main is {"12","+","3"} and arr1 is {"1","0","1"}.
        Dim k As Char()
        Dim val1 As Integer
        Dim num As String
        Dim char_str As String
        Dim indexNumeric As Integer
        k = txtval.ToCharArray()
        For val1 = 0 To k.GetUpperBound(0)
            ' Lower-case a-f are not value characters, so they end up in operator tokens.
            If IsNumeric(k(val1)) Or k(val1) = "A" Or k(val1) = "B" Or k(val1) = "C" _
            Or k(val1) = "D" Or k(val1) = "E" Or k(val1) = "F" Then
                char_str = char_str + k(val1)
                If Len(num) <> 0 Then
                    ' ReDim Preserve sizes both arrays to exactly the token count, which keeps
                    ' arr_main and arr1 the same length. Every loop over arr1 that indexes
                    ' arr_main depends on that.
                    ReDim Preserve arr_main(indexNumeric), arr1(indexNumeric)
                    arr_main(indexNumeric) = num
                    arr1(indexNumeric) = "0"
                    indexNumeric = indexNumeric + 1
                    num = ""
                End If
            Else
                num = num + k(val1)
                If Len(char_str) > 0 Then
                    ReDim Preserve arr_main(indexNumeric), arr1(indexNumeric)
                    arr_main(indexNumeric) = char_str
                    arr1(indexNumeric) = "1"
                    indexNumeric = indexNumeric + 1
                    char_str = ""
                End If
            End If
        Next val1
        ' Each branch flushes the other run, so at most one run is still pending here. An empty
        ' input adds no token and leaves arr_main and arr1 as they were.
        If Len(char_str) > 0 Then
            ReDim Preserve arr_main(indexNumeric), arr1(indexNumeric)
            arr_main(indexNumeric) = char_str
            arr1(indexNumeric) = "1"
        ElseIf Len(num) <> 0 Then
            ReDim Preserve arr_main(indexNumeric), arr1(indexNumeric)
            arr_main(indexNumeric) = num
            arr1(indexNumeric) = "0"
        End If
    End Sub
    ' 0 Dec
    ' 1 Bin
    ' 2 Hex
    ' 3 Oct
    ''' <summary>
    ''' Om talet ska konverteras till Decimal
    ''' </summary>
    ''' <returns>Returnerar talet som string i den bashexakoden som angivits</returns>
    Public Function _Convert_TODECIMAL() As String
        ' Every base appends the tokens unchanged, so the result is the parsed input rejoined
        ' without conversion or wrapping.
        Dim decimal_String As String
        Select Case tbase
            Case 0
                For Me.i = 0 To arr_main.GetUpperBound(0)
                    decimal_String = decimal_String + arr_main(Me.i)
                Next Me.i
            Case 1
                For Me.i = 0 To arr_main.GetUpperBound(0)
                    decimal_String = decimal_String + arr_main(Me.i)
                Next Me.i
            Case 2
                For Me.i = 0 To arr_main.GetUpperBound(0)
                    decimal_String = decimal_String + arr_main(Me.i)
                Next Me.i
            Case 3
                For Me.i = 0 To arr_main.GetUpperBound(0)
                    decimal_String = decimal_String + arr_main(Me.i)
                Next Me.i
        End Select
        Return decimal_String
    End Function
    ' 0 Dec
    ' 1 Bin
    ' 2 Hex
    ' 3 Oct
    ''' <summary>
    ''' om ingående bashexakod ska ges ut som samma bashexakod
    ''' </summary>
    ''' <returns>Returnerar string enligt indatans bashexakod</returns>
    Public Function _Convert_SameBase() As String
        ' Converts to decimal, wraps to the bit size, then converts back, so the input base is
        ' kept but the value is wrapped. Hex "1FF" at 8 bits gives 511, then 255, then "FF".
        Dim same_string As String
        Select Case tbase
            Case 0
                ' Decimal input is already in arr_main, so it is only wrapped and copied.
                Check_BitSize()
                arr_Dec = arr_main.Clone
                For Me.i = 0 To arr_Dec.GetUpperBound(0)
                    same_string = same_string + arr_Dec(Me.i)
                Next Me.i
            Case 1
                Bin_toDec()
                Check_BitSize()
                Dec_toBin()
                For Me.i = 0 To arr_Bin.GetUpperBound(0)
                    same_string = same_string + arr_Bin(Me.i)
                Next Me.i
            Case 2
                Hex_toDec()
                Check_BitSize()
                Dec_toHex()
                For Me.i = 0 To arr_Hex.GetUpperBound(0)
                    same_string = same_string + arr_Hex(Me.i)
                Next Me.i
            Case 3
                Oct_toDec()
                Check_BitSize()
                Dec_toOct()
                For Me.i = 0 To arr_Oct.GetUpperBound(0)
                    same_string = same_string + arr_Oct(Me.i)
                Next Me.i
        End Select
        Return same_string
    End Function


    ''' <summary>
    ''' Omvandlar hex till decimal
    ''' </summary>
    Private Sub Hex_toDec()
        ' Convert.ToUInt32 throws for strings longer than eight hex digits. The Catch then sums
        ' each digit times 16^position as a Double. Large sums are stored in scientific notation,
        ' which Check_BitSize detects by its "E".
        Dim retVal As Double
        Dim power As Double
        For Me.i = 0 To arr1.GetUpperBound(0)
            If arr1(Me.i) = "1" Then
                Try
                    arr_main(Me.i) = Convert.ToUInt32(arr_main(Me.i), 16)
                Catch ex As Exception
                    power = arr_main(Me.i).Length - 1
                    For Me.j = 0 To arr_main(Me.i).Length - 1
                        If IsNumeric(arr_main(Me.i).Substring(j, 1)) Then
                            retVal = retVal + arr_main(Me.i).Substring(j, 1) * 16 ^ power
                        Else
                            retVal = retVal + Convert.ToInt32(arr_main(Me.i).Substring(j, 1), 16) * 16 ^ power
                        End If
                        power = power - 1
                    Next
                    arr_main(Me.i) = retVal
                    retVal = 0
                End Try
            End If
        Next Me.i
    End Sub
    ''' <summary>
    ''' Omvandlar oct till decimal
    ''' </summary>
    Private Sub Oct_toDec()
        Dim retVal As Double
        Dim power As Double
        Dim k As Integer
        Dim I As Integer
        For I = 0 To arr1.GetUpperBound(0)
            If arr1(I) = "1" Then
                Try
                    arr_main(I) = Convert.ToUInt32(arr_main(I), 8)
                Catch ex As Exception
                    power = arr_main(I).Length - 1
                    For k = 0 To arr_main(I).Length - 1
                        retVal = retVal + arr_main(I).Substring(k, 1) * 8 ^ power
                        power = power - 1
                    Next
                    arr_main(I) = retVal
                    retVal = 0
                End Try
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Omvandlar bin till decimal
    ''' </summary>
    Private Sub Bin_toDec()
        ' Convert.ToUInt32 in base 2 takes up to 32 digits. Longer strings fall to the Catch, which
        ' sums the bits as a Double, e.g. "1011" = 8+0+2+1 = 11.
        Dim chardecimal, power As Double
        For Me.i = 0 To arr1.GetUpperBound(0)
            If arr1(Me.i) = "1" Then
                Try
                    arr_main(Me.i) = Convert.ToUInt32(arr_main(Me.i), 2)
                Catch ex As Exception
                    power = arr_main(Me.i).Length - 1
                    For Me.j = 0 To arr_main(Me.i).Length - 1
                        chardecimal = chardecimal + arr_main(Me.i).Substring(Me.j, 1) * 2 ^ power
                        power = power - 1
                    Next
                    arr_main(Me.i) = chardecimal
                    chardecimal = 0
                End Try

            End If
        Next Me.i
    End Sub

    ''' <summary>
    ''' Omvandlar Decimal till Bin
    ''' </summary>
    Private Sub Dec_toBin()
        ' Works on a copy so arr_main keeps the decimal values. Only tokens flagged "1" are
        ' converted; operators are copied unchanged.
        arr_Bin = arr_main.Clone

        For Me.i = 0 To arr1.GetUpperBound(0)
            If arr1(Me.i) = "1" Then
                arr_Bin(Me.i) = Convert.ToString(CLng(arr_Bin(Me.i)), 2)
            End If
        Next Me.i

    End Sub
    ''' <summary>
    ''' Omvandlar Decimal till Hex
    ''' </summary>
    Private Sub Dec_toHex()
        arr_Hex = arr_main.Clone
        For Me.i = 0 To arr1.GetUpperBound(0)
            If arr1(Me.i) = "1" Then
                ' Upper-cased to match the A-F that parse_string accepts as value characters.
                arr_Hex(Me.i) = Convert.ToString(CLng(arr_Hex(Me.i)), 16).ToUpper
            End If
        Next Me.i

    End Sub

    ''' <summary>
    ''' Omvandlar Decimal till Oct
    ''' </summary>
    Private Sub Dec_toOct()
        arr_Oct = arr_main.Clone

        For Me.i = 0 To arr1.GetUpperBound(0)
            If arr1(Me.i) = "1" Then
                arr_Oct(Me.i) = Convert.ToString(CLng(arr_Oct(Me.i)), 8)
            End If
        Next Me.i

    End Sub
    ''' <summary>
    ''' Begränsar talen till vald bitstorlek med modulo
    ''' </summary>
    Private Sub Check_BitSize()
        ' tbit 0, 1 and 2 wrap to 8, 16 and 32 bits, e.g. 300 at 8 bits gives 44. Any other tbit
        ' leaves the values unwrapped.
        Dim k As Integer
        Select Case tbit
            Case 0
                For k = 0 To arr1.GetUpperBound(0)
                    If arr1(k) = "1" Then
                        ' Values in scientific notation or above Long's maximum are reduced by
                        ' Get_Remainder on their digit string instead of by Mod on a Double.
                        If InStr(arr_main(k), "E") Or CDbl(arr_main(k)) > LONG_MAXVALUE Then

                            arr_main(k) = Get_Remainder(arr_main(k), 256)
                        Else
                            arr_main(k) = CDbl(arr_main(k)) Mod 256
                        End If

                    End If
                Next k
            Case 1
                For k = 0 To arr1.GetUpperBound(0)
                    If arr1(k) = "1" Then
                        If InStr(arr_main(k), "E") Or CDbl(arr_main(k)) > LONG_MAXVALUE Then

                            arr_main(k) = Get_Remainder(arr_main(k), 65536)
                        Else
                            arr_main(k) = CDbl(arr_main(k)) Mod 65536
                        End If

                    End If
                Next k
            Case 2
                For k = 0 To arr1.GetUpperBound(0)
                    If arr1(k) = "1" Then
                        If InStr(arr_main(k), "E") Or CDbl(arr_main(k)) > LONG_MAXVALUE Then

                            arr_main(k) = Get_Remainder(arr_main(k), 4294967296)
                        Else
                            arr_main(k) = CDbl(arr_main(k)) Mod 4294967296
                        End If

                    End If
                Next k
        End Select
    End Sub

    ''' <summary>
    ''' Kontrolla bitsize på resultatet vid modulo
    ''' </summary>
    ''' <param name="val">Talet som ska kontrolleras</param>
    ''' <remarks>Funktionen är inte aktiv?</remarks>
    Private Function Check_ResultBitSize(ByVal val As Double) As Double
        Dim k As Integer
        Select Case tbit
            Case 0
                If val > LONG_MAXVALUE And InStr(val, "E") = 0 Then
                    val = Get_Remainder(arr_main(k), 256)
                Else
                    val = val Mod 256
                End If
            Case 1
                If val > LONG_MAXVALUE And InStr(val, "E") = 0 Then
                    val = Get_Remainder(val, 65536)
                Else
                    val = val Mod 65536
                End If
            Case 2
                If val > LONG_MAXVALUE And InStr(val, "E") = 0 Then
                    val = Get_Remainder(val, 4294967296)
                Else
                    val = val Mod 4294967296
                End If
        End Select
    End Function

    ''' <summary>
    ''' Gör om resultatet till det valda talsystemet
    ''' </summary>
    ''' <param name="val">Inparameter med talvärdet för konvertering</param>
    ''' <returns>string med värdet</returns>
    Public Function _ReturnResult(ByVal val) As String
        ' A negative value is reduced by the modulus and gets one modulus added first, so -1 at
        ' 8 bits becomes 255 and prints as "FF" in hex, and -300 becomes 212.
        If val < 0 Then
            Select Case tbit
                Case 0
                    val = val Mod 256 + 256
                Case 1
                    val = val Mod 65536L + 65536L
                Case 2
                    val = val Mod 4294967296 + 4294967296
            End Select
        End If

        ' This Mod wraps positive overflow, e.g. 70000 at 16 bits gives 4464.
        Select Case tbit
            Case 0
                val = val Mod 256
            Case 1
                val = val Mod 65536L
            Case 2
                val = val Mod 4294967296
        End Select

        ' tbase 0 and any unknown base fall to Case Else and return decimal.
        Select Case tbase
            Case 1
                Return Convert.ToString(CLng(val), 2)
            Case 2
                Return CLng(val).ToString("X").ToUpper
            Case 3
                Return Oct(val)
            Case Else
                Return CStr(val)
        End Select
    End Function
    ''' <summary>
    ''' Skapar talet vid overflow 
    ''' </summary>
    Public Function Get_Remainder(ByVal val As String, ByVal Max_Value As Long) As Double
        ' Returns val modulo Max_Value for numbers too large for exact Double arithmetic. Any
        ' conversion failure returns 0.
        Dim retVal As String
        Try
            Dim index, k As Integer
            Dim newval(), newval1() As String
            retVal = Nothing

            'Först kon kelar vi overflow värdet i stringformat
            If InStr(val, "E") Then
                newval = Split(val, "E")
                If InStr(newval(0), decimalSeparator) Then
                    index = InStr(newval(0), decimalSeparator)
                    newval(1) = CDbl(newval(1)) - (newval(0).Length - index)
                    newval1 = Split(newval(0), decimalSeparator)
                    newval(0) = newval1(0) & newval1(1)
                End If
                For k = 0 To CDbl(newval(1)) - 1 ' decimalerna i indexet motsvarar imax=Ln(decimalerna)/ln(10)
                    newval(0) = newval(0) & "0"
                Next k
                val = newval(0)
            End If

            'Sedan borde värdet i stringversionen vara kompatibel med byte, vilket betyder att det inte kommer att överstiga mer än 9 sifferet
            For k = 0 To val.ToCharArray.GetUpperBound(0)
                retVal = retVal & val.ToCharArray()(k)
                'Om valet är byte och värdet är större än 256 så gör vi överschrivning av värdet
                If CDbl(retVal) >= Max_Value Then
                    retVal = CDbl(retVal) Mod Max_Value
                End If
            Next k
            Return CDbl(retVal)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Utför basväxling då den ingående basen inte är decimal enligt krav
    ''' </summary>
    ''' <returns>Returnerar string i format enligt vald bashex</returns>
    Public Function _Convert_Base1() As String
        ' Each tbase pairs a source base with a different target. 0 reads octal and returns
        ' decimal, 1 takes decimal and returns binary, 2 reads binary and returns hex, and 3 reads
        ' hex and returns octal.
        Dim arr_Base_1 As String
        Select Case tbase
            Case 0
                Oct_toDec()
                Check_BitSize()
                arr_Dec = arr_main.Clone
                For Me.i = 0 To arr_Dec.GetUpperBound(0)
                    arr_Base_1 = arr_Base_1 + arr_Dec(Me.i)
                Next Me.i
            Case 1
                arr_Dec = arr_main.Clone
                Check_BitSize()
                Dec_toBin()
                For Me.i = 0 To arr_Bin.GetUpperBound(0)
                    arr_Base_1 = arr_Base_1 + arr_Bin(Me.i)
                Next Me.i
            Case 2
                Bin_toDec()
                Check_BitSize()
                Dec_toHex()
                For Me.i = 0 To arr_Hex.GetUpperBound(0)
                    arr_Base_1 = arr_Base_1 + arr_Hex(Me.i)
                Next Me.i
            Case 3
                Hex_toDec()
                Check_BitSize()
                Dec_toOct()
                For Me.i = 0 To arr_Oct.GetUpperBound(0)
                    arr_Base_1 = arr_Base_1 + arr_Oct(Me.i)
                Next Me.i
        End Select
        Return arr_Base_1
    End Function

End Class
