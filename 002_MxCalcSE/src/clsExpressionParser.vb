Option Strict Off
Option Explicit On
''' <summary>
''' Evaluates an entry while parsing it, with the grammar of its syntax-only twin clsShowTipParser.
''' Numbers come back as wDouble and matrices as matrix2. The first error ends the parse: its
''' message goes to ParserErrorString and Nothing is returned; after a good parse the string is "".
''' </summary>
Friend Class clsExpressionParser
    Public gObjectType As String 'type name of the last result: "wDouble" or "matrix2"
    Dim mTokenSymbols() As String 'the token symbols (+,-,*,/ ....)
    Dim mExpression As String 'the expression to be parsed
    Dim mPosition As Integer 'current position inside of expression
    Dim mLastTokenLength As Integer 'length of last retrieved token
    Dim mAngle As Short '0 degree, 1 radian, 2 grad (Angle_Type)
    Private Enum ParserTokens
        TOK_UNKNOWN = 0
        TOK_FIRST = 1
        TOK_ADD = 1
        TOK_SUBTRACT = 2
        TOK_MULTIPLY = 3
        TOK_DIVIDE = 4
        TOK_EXPO = 5
        TOK_FACT = 6
        TOK_PERCENT = 7
        TOK_OPEN_PARENTHESES = 8
        TOK_CLOSE_PARENTHESES = 9
        TOK_COMA = 10
        TOK_OPEN_PARENTHESES_MATRIX = 11
        TOK_CLOSE_PARENTHESES_MATRIX = 12
        TOK_AND = 13
        TOK_OR = 14
        TOK_XOR = 15
        TOK_NAND = 16
        TOK_NOR = 17
        TOK_MOD = 18
        TOK_SHL = 19
        TOK_SHR = 20
        TOK_RTL = 21
        TOK_RTR = 22
        TOK_LAST = 22
    End Enum

    Public Sub New()
        MyBase.New()
        ReDim mTokenSymbols(ParserTokens.TOK_LAST)
        mTokenSymbols(ParserTokens.TOK_ADD) = "+"
        mTokenSymbols(ParserTokens.TOK_SUBTRACT) = "-"
        mTokenSymbols(ParserTokens.TOK_MULTIPLY) = "*"
        mTokenSymbols(ParserTokens.TOK_DIVIDE) = "/"
        mTokenSymbols(ParserTokens.TOK_EXPO) = "^"
        mTokenSymbols(ParserTokens.TOK_FACT) = "!"
        mTokenSymbols(ParserTokens.TOK_PERCENT) = "%"
        mTokenSymbols(ParserTokens.TOK_OPEN_PARENTHESES) = "("
        mTokenSymbols(ParserTokens.TOK_CLOSE_PARENTHESES) = ")"
        mTokenSymbols(ParserTokens.TOK_COMA) = COMMA
        mTokenSymbols(ParserTokens.TOK_OPEN_PARENTHESES_MATRIX) = "["
        mTokenSymbols(ParserTokens.TOK_CLOSE_PARENTHESES_MATRIX) = "]"
        mTokenSymbols(ParserTokens.TOK_AND) = "and"
        mTokenSymbols(ParserTokens.TOK_OR) = "or"
        mTokenSymbols(ParserTokens.TOK_XOR) = "xor"
        mTokenSymbols(ParserTokens.TOK_NAND) = "nand"
        mTokenSymbols(ParserTokens.TOK_NOR) = "nor"
        mTokenSymbols(ParserTokens.TOK_MOD) = "mod"
        mTokenSymbols(ParserTokens.TOK_SHL) = "lsh"
        mTokenSymbols(ParserTokens.TOK_SHR) = "rsh"
        mTokenSymbols(ParserTokens.TOK_RTL) = "lrt"
        mTokenSymbols(ParserTokens.TOK_RTR) = "rrt"
        Randomize() 'rnd() starts at a new place each run
    End Sub

    ''' <summary>
    ''' angle is the Angle_Type the trig and hyperbolic functions read their argument in (and give
    ''' their inverse's result in).
    ''' </summary>
    Public Function ParseExpression(ByVal Expression As String, ByVal angle As Short) As Object
        Dim value As Object
        ParserErrorString = ""
        mExpression = Expression
        mAngle = angle
        mPosition = 1
        Try
            SkipSpaces()
            value = ParseNumExp()
            ' Text left over means the grammar stopped before the end.
            If mPosition <= Len(mExpression) Then
                If GetToken() = ParserTokens.TOK_CLOSE_PARENTHESES Then RaiseError("'(' Expected")
                RaiseError("Syntax Error")
            End If
        Catch ex As Exception
            ParserErrorString = ex.Message
            Return Nothing
        End Try
        If TypeOf value Is matrix2 Then
            gObjectType = "matrix2"
            Return value
        End If
        gObjectType = "wDouble"
        Dim result As New wDouble
        result.value = value
        Return result
    End Function

    'NumExp = Term {[+-] Term}
    Private Function ParseNumExp() As Object
        Dim value As Object = ParseTerm()
        Do While mPosition <= Len(mExpression)
            Select Case GetToken()
                Case ParserTokens.TOK_ADD
                    SkipLastToken()
                    value = Add(value, ParseTerm())
                Case ParserTokens.TOK_SUBTRACT
                    SkipLastToken()
                    value = Subtract(value, ParseTerm())
                Case Else
                    Exit Do
            End Select
        Loop
        Return value
    End Function

    'Term = expo {[* / and or xor nand nor mod lsh rsh lrt rrt] expo}; a "(" or a value right after
    'another (2 3, 2sin(30), 2[A]) is an implied *
    Private Function ParseTerm() As Object
        Dim value As Object = ParseEXPO()
        Dim token As ParserTokens
        Do While mPosition <= Len(mExpression)
            token = GetToken()
            Select Case token
                Case ParserTokens.TOK_MULTIPLY
                    SkipLastToken()
                    value = Multiply(value, ParseEXPO())
                Case ParserTokens.TOK_DIVIDE
                    SkipLastToken()
                    value = Divide(value, ParseEXPO())
                Case ParserTokens.TOK_AND To ParserTokens.TOK_RTR
                    SkipLastToken()
                    value = Bitwise(token, ToNum(value), ToNum(ParseEXPO()))
                Case ParserTokens.TOK_OPEN_PARENTHESES, ParserTokens.TOK_OPEN_PARENTHESES_MATRIX
                    value = Multiply(value, ParseEXPO())
                Case ParserTokens.TOK_UNKNOWN
                    If Not IsMultiplayer() Then Exit Do
                    value = Multiply(value, ParseEXPO())
                Case Else
                    Exit Do
            End Select
        Loop
        Return value
    End Function

    'expo = value {^ value | ! | %}
    Private Function ParseEXPO() As Object
        Dim value As Object = ParseValue()
        Do While mPosition <= Len(mExpression)
            Select Case GetToken()
                Case ParserTokens.TOK_EXPO
                    SkipLastToken()
                    value = ToNum(value) ^ ToNum(ParseValue())
                Case ParserTokens.TOK_FACT
                    SkipLastToken()
                    value = fact(ToNum(value))
                Case ParserTokens.TOK_PERCENT
                    SkipLastToken()
                    value = ToNum(value) / 100
                Case Else
                    Exit Do
            End Select
        Loop
        Return value
    End Function

    'value = [+-] Atom | [+-] (NumExp)
    Private Function ParseValue() As Object
        Dim value As Object
        Dim negative As Boolean
        Select Case GetToken()
            Case ParserTokens.TOK_SUBTRACT
                SkipLastToken()
                negative = True
            Case ParserTokens.TOK_ADD
                SkipLastToken()
        End Select
        If GetToken() = ParserTokens.TOK_OPEN_PARENTHESES Then
            SkipLastToken()
            value = ParseNumExp()
            If GetToken() <> ParserTokens.TOK_CLOSE_PARENTHESES Then RaiseError("')' Expected")
            SkipLastToken()
        Else
            value = ParseAtom()
        End If
        If negative Then value = Multiply(-1, value)
        Return value
    End Function

    ''' <summary>
    ''' Reads one number (ddd.dddE+dd, with the culture's separator), function call or "[name]"
    ''' matrix.
    ''' </summary>
    Private Function ParseAtom() As Object
        Dim nextPosition As Integer = mPosition
        Dim decimalFound As Boolean
        Dim symbol As String
        If mPosition > Len(mExpression) Then RaiseError("Syntax Error")

        If IsDigit(Mid(mExpression, nextPosition, 1)) Or Mid(mExpression, nextPosition, 1) = decimalSeparator Then
            Do While IsDigit(Mid(mExpression, nextPosition, 1)) Or _
            Mid(mExpression, nextPosition, 1) = decimalSeparator Or _
            UCase(Mid(mExpression, nextPosition, 2)) = "E+" Or _
            UCase(Mid(mExpression, nextPosition, 2)) = "E-"
                If Mid(mExpression, nextPosition, 1) = decimalSeparator Then
                    If decimalFound Then RaiseError("Syntax Error")
                    decimalFound = True
                End If
                If UCase(Mid(mExpression, nextPosition, 1)) = "E" Then
                    nextPosition = nextPosition + 2
                Else
                    nextPosition = nextPosition + 1
                End If
            Loop
            symbol = Mid(mExpression, mPosition, nextPosition - mPosition)
            mPosition = nextPosition
            SkipSpaces()
            Try
                Return CDbl(symbol)
            Catch ex As Exception
                RaiseError("Syntax Error")
            End Try
        End If

        If IsLetter(Mid(mExpression, nextPosition, 1)) Then
            nextPosition = nextPosition + 1
            Do While nextPosition <= Len(mExpression)
                If Not IsValidSymbolCharacter(Mid(mExpression, nextPosition, 1)) Then Exit Do
                nextPosition = nextPosition + 1
            Loop
            symbol = Mid(mExpression, mPosition, nextPosition - mPosition)
            mPosition = nextPosition
            SkipSpaces()
            Return ParseFunction(symbol)
        End If

        If GetToken() = ParserTokens.TOK_OPEN_PARENTHESES_MATRIX Then
            SkipLastToken()
            nextPosition = mPosition
            Do While nextPosition <= Len(mExpression)
                If Not IsValidSymbolCharacter(Mid(mExpression, nextPosition, 1)) Then Exit Do
                nextPosition = nextPosition + 1
            Loop
            symbol = Mid(mExpression, mPosition, nextPosition - mPosition)
            mPosition = nextPosition
            SkipSpaces()
            If GetToken() <> ParserTokens.TOK_CLOSE_PARENTHESES_MATRIX Then RaiseError("']' Expected")
            SkipLastToken()
            Dim mat As New matrix2
            Try
                mat.assing(symbol)
            Catch ex As Exception
                RaiseError("Unknown Matrix [" & symbol & "]")
            End Try
            Return mat
        End If
        RaiseError("Syntax Error")
    End Function

    ''' <summary>
    ''' Reads the argument list after a function name and returns the function's value. The
    ''' statistics keys write "(X)": X there stands for the DATA values (Stat_Data).
    ''' </summary>
    Private Function ParseFunction(ByVal symbol As String) As Object
        Dim name As String = UCase(symbol)
        Dim args As New ArrayList
        Dim x As Double
        If Not IsBuiltInFunction(name) Then RaiseError("Unknown Name " & symbol)
        If GetToken() <> ParserTokens.TOK_OPEN_PARENTHESES Then RaiseError("'(' Expected")
        SkipLastToken()
        If Mid(mExpression, mPosition, 1) = "X" Then
            mPosition = mPosition + 1
            SkipSpaces()
        ElseIf GetToken() <> ParserTokens.TOK_CLOSE_PARENTHESES Then
            args.Add(ParseNumExp())
            Do While GetToken() = ParserTokens.TOK_COMA
                SkipLastToken()
                args.Add(ParseNumExp())
            Loop
        End If
        If GetToken() <> ParserTokens.TOK_CLOSE_PARENTHESES Then RaiseError("')' Expected")
        SkipLastToken()

        Select Case name
            Case "RND"
                CheckCount(args, 0, 0)
                Return Rnd()
            Case "SSD", "SD", "MEDIAN", "MEAN", "SUMX2", "SUMX", "MD", "AVD", "GM", "DSQ", "MAX", "MIN", "N"
                CheckCount(args, 0, 0)
                If Stat_Data Is Nothing Then RaiseError("No Data")
                Select Case name
                    Case "SSD" : Return SSD()
                    Case "SD" : Return SD()
                    Case "MEDIAN" : Return Median()
                    Case "MEAN" : Return MEAN()
                    Case "SUMX2" : Return SumX2()
                    Case "SUMX" : Return SumX()
                    Case "MD" : Return Max_occuring()
                    Case "AVD" : Return AVD()
                    Case "GM" : Return GM()
                    Case "DSQ" : Return DSQ()
                    Case "MAX" : Return max_val()
                    Case "MIN" : Return MIN_VAl()
                    Case "N" : Return N_VAlUE()
                End Select
            Case "NCR", "NPR"
                CheckCount(args, 2, 2)
                If name = "NCR" Then Return Combination(ToNum(args(0)), ToNum(args(1)))
                Return Permutation(ToNum(args(0)), ToNum(args(1)))
            Case "NPER", "RATE", "PV", "PMT", "FV"
                'the last two (fv or pv, beg/end) may be left out
                CheckCount(args, 3, 5)
                Select Case name
                    Case "NPER" : Return Financial.NPer(Arg(args, 0), Arg(args, 1), Arg(args, 2), Arg(args, 3), Due(args, 4))
                    Case "RATE" : Return Financial.Rate(Arg(args, 0), Arg(args, 1), Arg(args, 2), Arg(args, 3), Due(args, 4))
                    Case "PV" : Return Financial.PV(Arg(args, 0), Arg(args, 1), Arg(args, 2), Arg(args, 3), Due(args, 4))
                    Case "PMT" : Return Financial.Pmt(Arg(args, 0), Arg(args, 1), Arg(args, 2), Arg(args, 3), Due(args, 4))
                    Case "FV" : Return Financial.FV(Arg(args, 0), Arg(args, 1), Arg(args, 2), Arg(args, 3), Due(args, 4))
                End Select
            Case "PPMT"
                CheckCount(args, 4, 6)
                Return Financial.PPmt(Arg(args, 0), Arg(args, 1), Arg(args, 2), Arg(args, 3), Arg(args, 4), Due(args, 5))
            Case "SYD", "DDB"
                CheckCount(args, 4, 4)
                If name = "SYD" Then Return Financial.SYD(Arg(args, 0), Arg(args, 1), Arg(args, 2), Arg(args, 3))
                Return Financial.DDB(Arg(args, 0), Arg(args, 1), Arg(args, 2), Arg(args, 3))
            Case "SLN"
                CheckCount(args, 3, 3)
                Return Financial.SLN(Arg(args, 0), Arg(args, 1), Arg(args, 2))
            Case "TIP", "TIP1"
                'tip(no of person, percent, amount): TIP the total per person, TIP1 the tip
                CheckCount(args, 3, 3)
                If name = "TIP" Then Return Amount_Tip(Arg(args, 0), Arg(args, 1), Arg(args, 2))
                Return Calculate_Tip(Arg(args, 0), Arg(args, 1), Arg(args, 2))
            Case "SOLV"
                CheckCount(args, 2, 2)
                Dim a As matrix2 = ToMat(args(0))
                Dim b As matrix2 = ToMat(args(1))
                Return CheckMatrix(NewMatrix(a.Col, b.Col), "SOLV", a, b)
            Case "DET", "MDET", "ADJ", "TRA", "INV", "EIGV", "EIGL", "FNRM", "RANK"
                CheckCount(args, 1, 1)
                Dim m As matrix2 = ToMat(args(0))
                Select Case name
                    Case "DET", "MDET"
                        x = m.Determinant()
                        CheckMatrix(m, "", m, Nothing)
                        Return x
                    Case "ADJ", "INV", "EIGV"
                        Return CheckMatrix(NewMatrix(m.Row, m.Col), name, m, Nothing)
                    Case "EIGL"
                        Return CheckMatrix(New matrix2, name, m, Nothing)
                    Case "TRA"
                        m.Transpose()
                        Return m
                    Case "FNRM"
                        Return m.ForbNorm(m)
                    Case "RANK"
                        Return m.Rank(m)
                End Select
        End Select

        'the rest take one number
        CheckCount(args, 1, 1)
        x = ToNum(args(0))
        Select Case name
            Case "EXP" : Return Math.Exp(x)
            Case "LOG" : Return Math.Log(x)
            Case "LOG2" : Return Math.Log(x) / Math.Log(2)
            Case "LOG10" : Return Math.Log10(x)
            Case "ABS" : Return Math.Abs(x)
            Case "SGN" : Return Math.Sign(x)
            Case "SQR" : Return x * x
            Case "INT" : Return Int(x)
            Case "SQRT" : Return Math.Sqrt(x)
            Case "CUBE" : Return x * x * x
            Case "RECIP" : Return Divide(1, x)
            Case "CROOT" : Return Math.Sign(x) * Math.Abs(x) ^ (1 / 3)
            Case "SIN" : Return Sine(x)
            Case "COS" : Return Cosine(x)
            Case "TAN" : Return Divide(Sine(x), Cosine(x))
            Case "COT" : Return Divide(Cosine(x), Sine(x))
            Case "SEC" : Return Divide(1, Cosine(x))
            Case "CSC" : Return Divide(1, Sine(x))
            Case "ASIN" : Return FromRadians(Math.Asin(x))
            Case "ACOS" : Return FromRadians(Math.Acos(x))
            Case "ATAN" : Return FromRadians(Math.Atan(x))
            Case "ACOT" : Return FromRadians(Math.Atan(1 / x))
            Case "ASEC" : Return FromRadians(Math.Acos(1 / x))
            Case "ACSC" : Return FromRadians(Math.Asin(1 / x))
            Case "SINH" : Return Math.Sinh(ToRadians(x))
            Case "COSH" : Return Math.Cosh(ToRadians(x))
            Case "TANH" : Return Math.Tanh(ToRadians(x))
            Case "COTH" : Return 1 / Math.Tanh(ToRadians(x))
            Case "SECH" : Return 1 / Math.Cosh(ToRadians(x))
            Case "CSCH" : Return 1 / Math.Sinh(ToRadians(x))
            Case "ASINH" : Return FromRadians(Math.Log(x + Math.Sqrt(x * x + 1)))
            Case "ACOSH" : Return FromRadians(Math.Log(x + Math.Sqrt(x * x - 1)))
            Case "ATANH" : Return FromRadians(Math.Log((1 + x) / (1 - x)) / 2)
            Case "ACOTH" : Return FromRadians(Math.Log((x + 1) / (x - 1)) / 2)
            Case "ASECH" : Return FromRadians(Math.Log((1 + Math.Sqrt(1 - x * x)) / x))
            Case "ACSCH" : Return FromRadians(Math.Log(1 / x + Math.Sqrt(1 / (x * x) + 1)))
            Case "NOT" : Return _NOT(x)
            Case "CPL" : Return _CPL(x)
            Case "NORM" : Return CalculateNornalDist(x)
            Case "INVNORM" : Return SNormInv(x)
        End Select
    End Function

    ''' <summary>
    ''' Runs the matrix2 operation op ("SOLV", "ADJ", "INV", "EIGV", "EIGL"; "" for none) into
    ''' result and raises its _Error_Matrix, if any.
    ''' </summary>
    Private Function CheckMatrix(ByVal result As matrix2, ByVal op As String, ByVal a As matrix2, ByVal b As matrix2) As matrix2
        Select Case op
            Case "SOLV" : result.Solve(a, b)
            Case "ADJ" : result.Adjoint(a)
            Case "INV" : result.Inverse(a)
            Case "EIGV" : result.EigenVector(a)
            Case "EIGL" : result.EigenValue(a)
        End Select
        If result._Error_Matrix <> "" Then RaiseError(Trim(result._Error_Matrix))
        Return result
    End Function

    Private Function NewMatrix(ByVal rows As Double, ByVal cols As Double) As matrix2
        NewMatrix = New matrix2
        NewMatrix.Row = rows
        NewMatrix.Col = cols
        NewMatrix.SetDim()
    End Function

    Private Function Add(ByVal a As Object, ByVal b As Object) As Object
        If TypeOf a Is matrix2 And TypeOf b Is matrix2 Then
            Dim m As matrix2 = NewMatrix(a.Row, a.Col)
            m.add(a, b)
            Return CheckMatrix(m, "", a, b)
        End If
        Return ToNum(a) + ToNum(b)
    End Function

    Private Function Subtract(ByVal a As Object, ByVal b As Object) As Object
        If TypeOf a Is matrix2 And TypeOf b Is matrix2 Then
            Dim m As matrix2 = NewMatrix(a.Row, a.Col)
            m.Subtract(a, b)
            Return CheckMatrix(m, "", a, b)
        End If
        Return ToNum(a) - ToNum(b)
    End Function

    Private Function Multiply(ByVal a As Object, ByVal b As Object) As Object
        Dim m As matrix2
        If TypeOf a Is matrix2 And TypeOf b Is matrix2 Then
            a.Mult(b)
            Return CheckMatrix(a, "", a, b)
        End If
        'a number times a matrix, in either order
        If TypeOf b Is matrix2 Then Return Multiply(b, a)
        If TypeOf a Is matrix2 Then
            m = NewMatrix(a.Row, a.Col)
            m.ConstXmatrix(a, b)
            Return m
        End If
        Return a * b
    End Function

    Private Function Divide(ByVal a As Object, ByVal b As Object) As Object
        If ToNum(b) = 0 Then RaiseError("Division by Zero")
        If TypeOf a Is matrix2 Then Return Multiply(a, 1 / b)
        Return a / b
    End Function

    Private Function Bitwise(ByVal token As ParserTokens, ByVal a As Double, ByVal b As Double) As Double
        Select Case token
            Case ParserTokens.TOK_AND : Return _AND(a, b)
            Case ParserTokens.TOK_OR : Return _OR(a, b)
            Case ParserTokens.TOK_XOR : Return _XOR(a, b)
            Case ParserTokens.TOK_NAND : Return _NAND(a, b)
            Case ParserTokens.TOK_NOR : Return _NOR(a, b)
            Case ParserTokens.TOK_MOD
                If b = 0 Then RaiseError("Division by Zero")
                Return _MOD(a, b)
            Case ParserTokens.TOK_SHL : Return _SHL(a, b)
            Case ParserTokens.TOK_SHR : Return _SHR(a, b)
            Case ParserTokens.TOK_RTL : Return _RTL(a, b)
            Case ParserTokens.TOK_RTR : Return _RTR(a, b)
        End Select
    End Function

    Private Function ToNum(ByVal value As Object) As Double
        If TypeOf value Is matrix2 Then RaiseError("Invalid Matrix Operation")
        Return value
    End Function

    Private Function ToMat(ByVal value As Object) As matrix2
        If Not TypeOf value Is matrix2 Then RaiseError("Matrix Expected")
        Return value
    End Function

    Private Function ToRadians(ByVal x As Double) As Double
        Select Case mAngle
            Case 0 : Return x * Math.PI / 180
            Case 2 : Return x * Math.PI / 200
        End Select
        Return x
    End Function

    'sine and cosine of an angle in the current mode, rounded to 15 places so that sin(30) in
    'degrees is 0.5 and cos(90) is 0 rather than 6.1E-17
    Private Function Sine(ByVal x As Double) As Double
        Return Math.Round(Math.Sin(ToRadians(x)), 15)
    End Function

    Private Function Cosine(ByVal x As Double) As Double
        Return Math.Round(Math.Cos(ToRadians(x)), 15)
    End Function

    Private Function FromRadians(ByVal x As Double) As Double
        Select Case mAngle
            Case 0 : Return x * 180 / Math.PI
            Case 2 : Return x * 200 / Math.PI
        End Select
        Return x
    End Function

    Private Sub CheckCount(ByVal args As ArrayList, ByVal min As Integer, ByVal max As Integer)
        If args.Count < min Or args.Count > max Then RaiseError("Wrong Argument Count")
    End Sub

    'argument i as a number, 0 when it was left out
    Private Function Arg(ByVal args As ArrayList, ByVal i As Integer) As Double
        If i < args.Count Then Return ToNum(args(i))
        Return 0
    End Function

    'beg/end argument: 1 payments at the beginning of each period, 0 (or left out) at the end
    Private Function Due(ByVal args As ArrayList, ByVal i As Integer) As DueDate
        Return CType(Arg(args, i), DueDate)
    End Function

    Private Sub RaiseError(ByVal message As String)
        Err.Raise(vbObjectError + 512, , message)
    End Sub

    'gets the next non-whitespace token without skipping it; a word operator must not run on
    'into a name ("nor" in "norm")
    Private Function GetToken() As ParserTokens
        Dim token As Integer
        mLastTokenLength = 0
        If mPosition > Len(mExpression) Then Return ParserTokens.TOK_UNKNOWN
        For token = ParserTokens.TOK_FIRST To ParserTokens.TOK_LAST
            If Mid(mExpression, mPosition, Len(mTokenSymbols(token))) = mTokenSymbols(token) Then
                If token < ParserTokens.TOK_AND OrElse Not IsValidSymbolCharacter(Mid(mExpression, mPosition + Len(mTokenSymbols(token)), 1)) Then
                    mLastTokenLength = Len(mTokenSymbols(token))
                    Return token
                End If
            End If
        Next token
        Return ParserTokens.TOK_UNKNOWN
    End Function

    Private Sub SkipLastToken()
        mPosition = mPosition + mLastTokenLength
        SkipSpaces()
    End Sub

    Private Sub SkipSpaces()
        Do While mPosition <= Len(mExpression) And _
        (Mid(mExpression, mPosition, 1) = " " Or Mid(mExpression, mPosition, 1) = vbTab)
            mPosition = mPosition + 1
        Loop
    End Sub

    Private Function IsDigit(ByVal Character As String) As Boolean
        Return Character <> "" AndAlso Char.IsDigit(Character, 0)
    End Function

    Private Function IsLetter(ByVal Character As String) As Boolean
        Return Character <> "" AndAlso UCase(Character) >= "A" AndAlso UCase(Character) <= "Z"
    End Function

    Private Function IsValidSymbolCharacter(ByVal Character As String) As Boolean
        Return IsLetter(Character) Or IsDigit(Character) Or Character = "_"
    End Function

    ''' <summary>
    ''' Lookahead only: True when the next text starts a number or a built-in function name, a value
    ''' that may follow another with the multiplication sign left out ("(" and "[" are tokens).
    ''' </summary>
    Private Function IsMultiplayer() As Boolean
        Dim nextPosition As Integer = mPosition
        If IsDigit(Mid(mExpression, nextPosition, 1)) Or Mid(mExpression, nextPosition, 1) = decimalSeparator Then Return True
        If Not IsLetter(Mid(mExpression, nextPosition, 1)) Then Return False
        Do While IsValidSymbolCharacter(Mid(mExpression, nextPosition, 1))
            nextPosition = nextPosition + 1
        Loop
        Return IsBuiltInFunction(Mid(mExpression, mPosition, nextPosition - mPosition))
    End Function

    Private Function IsBuiltInFunction(ByVal name As String) As Boolean
        Select Case UCase(Trim(name))
            Case "EXP", "LOG", "LOG2", "LOG10", "ABS", "SGN", "SQR", "RND", "INT", "SQRT", "CUBE", "RECIP", "CROOT"
                Return True
            Case "SIN", "COS", "TAN", "COT", "SEC", "CSC", "ASIN", "ACOS", "ATAN", "ACOT", "ASEC", "ACSC"
                Return True
            Case "SINH", "COSH", "TANH", "COTH", "SECH", "CSCH", "ASINH", "ACOSH", "ATANH", "ACOTH", "ASECH", "ACSCH"
                Return True
            Case "SSD", "SD", "MEDIAN", "MEAN", "SUMX2", "SUMX", "MD", "AVD", "GM", "DSQ", "MAX", "MIN", "N", "NPR", "NCR", "NORM", "INVNORM"
                Return True
            Case "NPER", "RATE", "PV", "PMT", "FV", "PPMT", "SYD", "SLN", "DDB"
                Return True
            Case "DET", "ADJ", "TRA", "INV", "MDET", "EIGV", "EIGL", "SOLV", "FNRM", "RANK"
                Return True
            Case "NOT", "CPL", "TIP", "TIP1"
                Return True
        End Select
        Return False
    End Function

End Class
