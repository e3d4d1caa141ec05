Option Strict Off
Option Explicit On
''' <summary>
''' Checks syntax only, and on the way records which function call is still open so GetTip can show
''' its argument list. Results go to ArgumentList and HightlightArgument, errors to
''' ParserErrorString.
''' </summary>
Friend Class clsShowTipParser
    'parses expressions
    'does not evaluate, only syntax checking
    Dim mTokenSymbols() As String 'the token symbols (+,-,*,/ ....)
    Dim mExpression As String 'the expression to be parsed
    Dim mPosition As Integer 'current position inside of expression
    Dim mLastTokenLength As Integer 'length of last retrieved token
    Dim symbolArray() As String
    Dim ArgumentValue As Short
    Public ArgumentList As String
    Public HightlightArgument As String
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


    ''' <summary>
    ''' Expression is only read, never changed. When text is left over after parsing, this returns
    ''' early, and ArgumentList and HightlightArgument keep the values from the previous call.
    ''' </summary>
    Public Sub ParseTip(ByRef Expression As String)
        On Error GoTo ErrorHandler
        'start parsing at first position
        ReDim symbolArray(0)
        ' Reset the open-call stack to a single empty slot. The array never has fewer than one
        ' slot, so symbolArray(UBound(symbolArray)) can always be read.
        symbolArray(0) = ""
        ArgumentValue = 0
        ParserErrorString = ""
        mExpression = Expression
        mPosition = 1
        SkipSpaces()
        ParseNumExp()
        SkipSpaces()
        ' Text still left here means the grammar stopped before the end, so no tip is computed.
        If mPosition <= Len(mExpression) Then
            'well this shouldn't be happening
            Exit Sub
        End If
        ' After a complete pass, the top of symbolArray is the innermost call whose ")" has not
        ' been typed yet.
        GetTip()

        Exit Sub
' Each routine has its own handler, so an error ends only that routine and its caller goes on
' parsing. The message is set only when none is set yet, which keeps the first one.
ErrorHandler:
        If ParserErrorString = "" Then 'unknown 'cause
            ParserErrorString = "Unknown Error in parser"
        End If
    End Sub

    'parses  a numerical expression
    '  f(x) NumExp = Term {[+-] Term}
    '          reduces to Term followed by zero or more
    '          sequences of [+-] term
    Private Sub ParseNumExp()

        On Error GoTo ErrorHandler
        'parse term
        ParseTerm()

        Do While mPosition <= Len(mExpression)


            ' Any token other than + or - ends the sum and is left for the caller to handle.
            Select Case GetToken()
                Case ParserTokens.TOK_ADD 'found +
                    SkipLastToken() 'skip +
                    ParseTerm() 'parse term
                Case ParserTokens.TOK_SUBTRACT 'found -
                    SkipLastToken() 'skip -
                    ParseTerm() 'parse term
                Case ParserTokens.TOK_UNKNOWN 'unknown token -> could be end
                    Exit Sub
                Case Else ' any other token
                    Exit Sub
            End Select
        Loop

        Exit Sub
ErrorHandler:
        If ParserErrorString = "" Then 'unknown 'cause
            ParserErrorString = "Unknown Error in parser"
        End If
    End Sub
    'parses a Term
    '     f(x) term = [+-] expo {[*/] expo}
    '           reduces to an optionanl -, with at least one
    '           term, followed by zero or more sequences of
    '           []+-]expo
    '          aditional note. we allow the replacement of [*/]
    '          by just a space, this indicates the multiplication
    '          of the two tokens that suround the space
    '          examples:   2*3 could be written as
    '                       2 3 or just as
    '                      2  3 without changing the meaning
    Private Sub ParseTerm()


        On Error GoTo ErrorHandler
        ParseEXPO()
        Do While mPosition <= Len(mExpression)

            Select Case GetToken()
                Case ParserTokens.TOK_OPEN_PARENTHESES, _
                If(IsMultiplayer(), GetToken(), ParserTokens.TOK_OPEN_PARENTHESES) 'found ( or whitespace or implied *
                    ParseEXPO() 'parse expo. Note no skip of token
                    'here since there is no token..
                Case ParserTokens.TOK_MULTIPLY 'found *
                    SkipLastToken() 'skip *
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_DIVIDE 'found /
                    SkipLastToken() 'skip /
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_AND 'found and
                    SkipLastToken() 'skip and
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_OR 'found or
                    SkipLastToken() 'skip or
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_XOR 'found xor
                    SkipLastToken() 'skip xor
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_NAND 'found nand
                    SkipLastToken() 'skip nand
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_NOR 'found nor
                    SkipLastToken() 'skip nor
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_MOD 'found mod
                    SkipLastToken() 'skip mod
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_SHL 'found lsh
                    SkipLastToken() 'skip lsh
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_SHR 'found rsh
                    SkipLastToken() 'skip rsh
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_RTL 'found rtl
                    SkipLastToken() 'skip rtl
                    ParseEXPO() 'parse expo
                Case ParserTokens.TOK_RTR 'found rtr
                    SkipLastToken() 'skip rtr
                    ParseEXPO() 'parse expo

                    'unknown token -> could be eo expressiosn
                Case ParserTokens.TOK_UNKNOWN
                    Exit Do
                    'every other token -> could be end of expression
                Case Else
                    Exit Sub
            End Select

        Loop

        Exit Sub
ErrorHandler:
        If ParserErrorString = "" Then 'unknown 'cause
            ParserErrorString = "Unknown Error in parser"
        End If
    End Sub
    'parses a value
    'value = [+-] Atom |
    '        (Numexp)

    Private Sub ParseValue()

        On Error GoTo ErrorHandler
        Select Case GetToken()
            Case ParserTokens.TOK_SUBTRACT 'if -
                SkipLastToken() 'skip it
            Case ParserTokens.TOK_ADD 'if +
                SkipLastToken() 'skip it
        End Select
        'get next token
        Select Case GetToken()
            Case ParserTokens.TOK_OPEN_PARENTHESES 'found (
                SkipLastToken() 'skip (
                ParseNumExp() 'parse NumExp
                Select Case GetToken()
                    Case ParserTokens.TOK_CLOSE_PARENTHESES
                        SkipLastToken() 'skip )
                    Case Else ' no ) found
                        ' This routine's own handler catches the raised error, so parsing resumes
                        ' in the caller.
                        If ParserErrorString = "" Then ParserErrorString = "')' Expected"
                        Err.Raise(vbObjectError + 512 + 3, , "')' Expected")
                End Select
                'any other token
            Case Else
                ParseAtom()
        End Select

        Exit Sub
ErrorHandler:
        If ParserErrorString = "" Then 'unknown 'cause
            ParserErrorString = "Unknown Error in parser"

        End If
    End Sub

    ''' <summary>
    ''' Reads one number, name, function call or "[name]" matrix. Names are pushed on symbolArray.
    ''' For the call still open, the number of arguments started so far is stored in ArgumentValue.
    ''' </summary>
    Private Sub ParseAtom()


        Dim token As ParserTokens
        On Error GoTo ErrorHandler
        Dim firstPosition As Integer ' first position of symbol
        Dim nextPosition As Integer ' next position
        Dim decimalFound As Boolean
        Dim numFound As Boolean
        Dim symbol As String
        Dim tipPosition As Short
        tipPosition = 0


        ' Nothing is left to read. A value missing at the very end is accepted, because the user
        ' may still be typing.
        If mPosition > Len(mExpression) Then Exit Sub

        firstPosition = mPosition
        nextPosition = firstPosition

        'test if we have a number: a digit of a decimal separator
        numFound = False
        ' A number starts with a digit or decimalSeparator. IsNumeric is applied to one character
        ' at a time.
        If (IsNumeric(Mid(mExpression, nextPosition, 1))) Or Mid(mExpression, nextPosition, 1) = decimalSeparator Then
            numFound = True
            nextPosition = nextPosition + 1
            decimalFound = False

            'read more numbers
            Do While IsNumeric(Mid(mExpression, nextPosition, 1)) Or _
            Mid(mExpression, nextPosition, 1) = decimalSeparator Or _
            Mid(mExpression, nextPosition, 2) = "E+" Or _
            Mid(mExpression, nextPosition, 2) = "e+" Or _
            Mid(mExpression, nextPosition, 2) = "E-" Or _
            Mid(mExpression, nextPosition, 2) = "e-"

                ' Exponent signs are taken as a pair with the letter, so "1E+5" is one number. In
                ' "1E5" the scan stops before the "E".
                If Mid(mExpression, nextPosition, 1) = decimalSeparator Then
                    If Not decimalFound Then
                        decimalFound = True
                    Else
                        ' A second separator returns here, leaving mPosition at the start of the
                        ' number; none of it is consumed.
                        Exit Sub
                    End If
                End If
                'sequence for mantissa is ddd.dddE+dd
                'we track the mantissa - to signal exit of repeated "."-loop
                'we also track the position - to test for "." - character
                'and to keep account of the current position (to repeat)
                'the loop doesn't break on second occurance of "." or mantissa
                'but that is caught be the subsequent call to numExp (which
                'will break on the second "." or mantissa by itself
                If Mid(mExpression, nextPosition, 2) = "E+" Or _
                Mid(mExpression, nextPosition, 2) = "e+" Or _
                Mid(mExpression, nextPosition, 2) = "E-" Or _
                Mid(mExpression, nextPosition, 2) = "e-" Then
                    nextPosition = nextPosition + 2
                Else
                    nextPosition = nextPosition + 1
                End If
            Loop
            ' The number is consumed only at this point, together with any blanks after it.
            mPosition = nextPosition
            SkipSpaces()
        End If

        'test for function
        If Not numFound Then
            ' Every identifier is pushed on symbolArray. A name without a following "(" is popped
            ' at once; a call is popped by its matched ")".
            If IsLetter(Mid(mExpression, nextPosition, 1)) Then
                nextPosition = nextPosition + 1
                'read more symbol characters
                Do While nextPosition <= Len(mExpression)
                    If IsValidSymbolCharacter(Mid(mExpression, nextPosition, 1)) Then
                        nextPosition = nextPosition + 1
                    Else
                        Exit Do
                    End If
                Loop

                'found symbol
                'add to symbol table
                symbol = Mid(mExpression, mPosition, nextPosition - mPosition)
                'the array is used for l-value assignment
                'so we outsmart the system, here we take
                'advatage of the fact that arrays can only
                'grow in VB by appending to the end.
                'so we build this 1 index array up by stacking
                'them on the end

                If symbolArray(0) = "" Then
                    'first time, don't change array just assign
                    symbolArray(0) = symbol
                Else
                    '>>second time, so we need to ReDim it
                    'preserve it and add to to end
                    ReDim Preserve symbolArray(UBound(symbolArray) + 1)
                    ' Growing by one keeps the earlier entries, so the array works as a stack with
                    ' its top at UBound.
                    symbolArray(UBound(symbolArray)) = symbol
                End If
                mPosition = nextPosition
                SkipSpaces()


                'test for parenthesises -> then it is an array index
                token = GetToken()
                If token = ParserTokens.TOK_OPEN_PARENTHESES Then
                    SkipLastToken() ' skip Tok_open_parentheses
                    ' nextPosition still points at the "(" after the name only when no blank
                    ' separates them. So this matches the placeholder "(X" written directly after
                    ' a name. The "X" is skipped without parsing and tipPosition stays 0.
                    If Mid(mExpression, nextPosition, 2) = "(X" Then
                        nextPosition = nextPosition + 2
                        mPosition = nextPosition
                        numFound = True
                    Else
                        ParseNumExp() ' parse numexp

                        ' The first argument counts even while it is still empty. For example,
                        ' "pv(" gives 1 and highlights "rate".
                        tipPosition = 1

                        token = GetToken()
                        If token = ParserTokens.TOK_COMA Then
                            'iterate through the parameter list
                            Do While token = ParserTokens.TOK_COMA
                                SkipLastToken() ' skip Tok_coma
                                'this is numexp -> do anything
                                ParseNumExp() ' parse it
                                ' Each separator moves on to the next argument, so n separators
                                ' mean argument n + 1.
                                tipPosition = tipPosition + 1
                                token = GetToken()
                            Loop
                        Else
                            'no parameters found -> could be end of expressinon
                            'might be syntax error as well
                        End If
                    End If
                    'if there is no " ) "-token -> this is array assignment
                    token = GetToken()
                    'the last few tokens decide wether this is error or end of expression
                    If token = ParserTokens.TOK_CLOSE_PARENTHESES Then
                        ' A matched ")" pops the call. The array shrinks by one, or slot 0 is
                        ' cleared when it is the only slot, so one slot always remains.
                        If ((UBound(symbolArray) > 0)) Then
                            ReDim Preserve symbolArray(UBound(symbolArray) - 1)
                        Else
                            symbolArray(UBound(symbolArray)) = ""
                        End If
                        SkipLastToken() ' skip tok_close_parentheses
                    Else
                        'error missing ")"
                    End If
                    'done with array assignment
                    numFound = True
                Else
                    'no arrayassignment here
                    If ((UBound(symbolArray) > 0)) Then
                        ReDim Preserve symbolArray(UBound(symbolArray) - 1)
                    Else
                        symbolArray(UBound(symbolArray)) = ""
                    End If
                End If
            Else
                'test for matrix declaration
                If Mid(mExpression, nextPosition, 1) = "[" Then
                    token = GetToken()
                    'test for tok_open_parnTheses_matrix
                    If token = ParserTokens.TOK_OPEN_PARENTHESES_MATRIX Then
                        ' Matrix names are read but never pushed on symbolArray, so they do not
                        ' change the tip.
                        SkipLastToken() ' skip tok_open_parentheses_matrix
                        nextPosition = nextPosition + 1

                        If IsLetter(Mid(mExpression, nextPosition, 1)) Then


                            'read more symbol characters
                            Do While nextPosition <= Len(mExpression)
                                If IsValidSymbolCharacter(Mid(mExpression, nextPosition, 1)) Then
                                    nextPosition = nextPosition + 1
                                Else
                                    Exit Do
                                End If
                            Loop
                            symbol = Mid(mExpression, mPosition, nextPosition - mPosition)
                            mPosition = nextPosition
                            SkipSpaces()
                        Else
                            'error
                        End If

                        'if there is no number set it to the first
                        'if at end of parameter list keep old value
                        token = GetToken()
                        ' Without "]", numFound stays False even though the "[" has already been
                        ' consumed.
                        If token = ParserTokens.TOK_CLOSE_PARENTHESES_MATRIX Then
                            numFound = True
                            SkipLastToken() 'skip ]
                        End If

                    End If
                End If

            End If
        End If

        If Not numFound Then
            'error here
        End If
        ' Only the call still on top of the stack reports its argument count. Take "pv(1 s sin(2)
        ' s", where s is the TOK_COMA symbol. sin is pushed and then popped, so pv is on top
        ' again, and the third ParseNumExp leaves tipPosition at 3. GetTip then highlights "pmt".
        ' If the text ends at "pv(1 s sin(", sin stays on top, the pv check fails, and
        ' ArgumentValue keeps the 1 that sin stored.
        If symbolArray(UBound(symbolArray)) = symbol Then
            ArgumentValue = tipPosition
        End If

        Exit Sub
ErrorHandler:
        If ParserErrorString = "" Then 'unknown 'cause
            ParserErrorString = "Unknown Error in parser"
        End If

    End Sub

    'gets the currently next non-whitespace token in the stream
    'does not skip the token!
    'does not modify any class variable
    'mPos
    Private Function GetToken() As ParserTokens
        Dim tokenID As ParserTokens
        'test for end of expression
        If mPosition > Len(mExpression) Then
            GetToken = ParserTokens.TOK_UNKNOWN
            Exit Function
        End If

        'no -> must be some token
        tokenID = ParserTokens.TOK_UNKNOWN
        ' When nothing matches, the length stays 0, so SkipLastToken after an unknown token only
        ' skips blanks.
        mLastTokenLength = 0

        'find first matching token
        Dim token As Short
        ' All symbols 1 to 22 are tested, in enum order, and the first one whose text matches at
        ' mPosition wins.
        For token = ParserTokens.TOK_FIRST To ParserTokens.TOK_LAST
            If Mid(mExpression, mPosition, Len(mTokenSymbols(token))) = mTokenSymbols(token) Then
                tokenID = token
                mLastTokenLength = Len(mTokenSymbols(token))
                Exit For
            End If
        Next token
        ' This does not move mPosition; the caller decides whether to skip the token.
        GetToken = tokenID
    End Function

    'skips the last read token in the stream
    'assumes that the last token is in mLastTokenLen
    'modifies mPos
    Private Sub SkipLastToken()
        ' Valid only straight after GetToken, which sets mLastTokenLength.
        mPosition = mPosition + mLastTokenLength
        SkipSpaces()
    End Sub
    ''' <summary>
    ''' Only spaces and tabs count as blanks.
    ''' </summary>
    Private Sub SkipSpaces()
        Do While mPosition <= Len(mExpression) And _
        (Mid(mExpression, mPosition, 1) = " " Or Mid(mExpression, mPosition, 1) = vbTab)
            mPosition = mPosition + 1
        Loop
    End Sub
    Private Function IsLetter(ByRef Character As String) As Boolean
        Dim charCode As Integer
        ' Asc raises an error for an empty string, for example when Mid reads past the end of the
        ' text. Only ASCII A to Z count as letters; accented letters do not.
        charCode = Asc(UCase(Character))
        If charCode >= Asc("A") And charCode <= Asc("Z") Then
            IsLetter = True
            Exit Function
        End If
        IsLetter = False
    End Function
    Private Function IsValidSymbolCharacter(ByRef Character As String) As Boolean
        ' Letters, digits and "_" may follow the first letter of a name.
        If IsLetter(Character) Or IsNumeric(Character) Or Character = "_" Then
            IsValidSymbolCharacter = True
            Exit Function
        End If
        IsValidSymbolCharacter = False
    End Function


    Private Sub Class_Initialize_Renamed()
        'setting up the tokens
        'note that we are indirectly defining the order here as well!
        ' eg: 'xx' will be recognized before 'x', thus defining the order
        ReDim mTokenSymbols(ParserTokens.TOK_LAST)
        ' Matching order comes from the enum values that GetToken uses as indexes, not from the
        ' order of these assignments.
        mTokenSymbols(ParserTokens.TOK_ADD) = "+"
        mTokenSymbols(ParserTokens.TOK_SUBTRACT) = "-"
        mTokenSymbols(ParserTokens.TOK_MULTIPLY) = "*"
        mTokenSymbols(ParserTokens.TOK_DIVIDE) = "/"
        'gap since 5,6,7 are in ParseExpo
        mTokenSymbols(ParserTokens.TOK_OPEN_PARENTHESES) = "("
        mTokenSymbols(ParserTokens.TOK_CLOSE_PARENTHESES) = ")"
        mTokenSymbols(ParserTokens.TOK_EXPO) = "^"
        mTokenSymbols(ParserTokens.TOK_FACT) = "!"
        mTokenSymbols(ParserTokens.TOK_PERCENT) = "%"
        ' The argument separator is matched against this exact character, so no other character is
        ' returned as TOK_COMA.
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

    End Sub
    Public Sub New()
        MyBase.New()
        ' mTokenSymbols must be filled before any parse, because GetToken reads it.
        Class_Initialize_Renamed()
    End Sub
    Private Sub ParseEXPO()


        On Error GoTo ErrorHandler
        'parse  value
        ParseValue()

        Do While mPosition <= Len(mExpression)

            Select Case GetToken()
                ' "^" needs a right operand. "!" and "%" are postfix and take none.
                Case ParserTokens.TOK_EXPO 'found ^
                    SkipLastToken() 'skip ^
                    ParseValue() 'parse value
                Case ParserTokens.TOK_FACT 'found !
                    SkipLastToken() 'skip !
                Case ParserTokens.TOK_PERCENT ' found %
                    SkipLastToken() ' skip %

                    'if unknown token just exit
                    'could be end either end of value or syntax error
                Case ParserTokens.TOK_UNKNOWN And Not IsMultiplayer()
                    Exit Do

                Case Else
                    Exit Sub
            End Select
        Loop

        Exit Sub
ErrorHandler:
        If ParserErrorString = "" Then 'unknown 'cause
            ParserErrorString = "Unknown Error in parser"
        End If
    End Sub
    Public Sub GetTip()
        Dim uCaseToken As String
        ' The key is the top of the stack, upper-cased, with "(" appended, so "Pv" and "pv" both
        ' match "PV(". When the stack is empty the key is just "(" and falls through to Case Else.
        uCaseToken = UCase(Trim(symbolArray(UBound(symbolArray))))
        uCaseToken = uCaseToken + "("
        ArgumentList = ""
        HightlightArgument = ""

        Select Case uCaseToken
            ' Single-argument functions always highlight "X", whatever ArgumentValue is.
            Case "EXP(", "LOG(", "LOG2(", "LOG10(", "ABS(", "SGN(", "SQR(", "RND(", "INT(", "SQRT(", "CUBE(", "RECIP(", "CROOT("

                Select Case uCaseToken
                    Case "EXP("
                        ArgumentList = "exp(X)"
                        HightlightArgument = "X"
                    Case "LOG("
                        ArgumentList = "log(X)"
                        HightlightArgument = "X"
                    Case "LOG2("
                        ArgumentList = "log2(X)"
                        HightlightArgument = "X"
                    Case "LOG10("
                        ArgumentList = "log10(X)"
                        HightlightArgument = "X"
                    Case "ABS("
                        ArgumentList = "abs(X)"
                        HightlightArgument = "X"
                    Case "SGN("
                        ArgumentList = "sgn(X)"
                        HightlightArgument = "X"
                    Case "SQR("
                        ArgumentList = "sqr(X)"
                        HightlightArgument = "X"
                    Case "RND("
                        ArgumentList = "rnd()"
                        HightlightArgument = ""
                    Case "INT("
                        ArgumentList = "int(X)"
                        HightlightArgument = "X"
                    Case "SQRT("
                        ArgumentList = "sqrt(X)"
                        HightlightArgument = "X"
                    Case "CUBE("
                        ArgumentList = "cube(X)"
                        HightlightArgument = "X"
                    Case "RECIP("
                        ArgumentList = "recip(X)"
                        HightlightArgument = "X"
                    Case "CROOT("
                        ArgumentList = "croot(X)"
                        HightlightArgument = "X"
                End Select
            Case "TIP("
                ArgumentList = "tip(no of person,percent,amount)"
                ' An ArgumentValue of 0, or one beyond the list, leaves HightlightArgument empty
                ' while ArgumentList is still set.
                Select Case ArgumentValue
                    Case 1
                        HightlightArgument = "no of person"
                    Case 2
                        HightlightArgument = "percent"
                    Case 3
                        HightlightArgument = "amount"
                End Select
            Case "SIN(", "COS(", "TAN(", "COT(", "SEC(", "CSC("
                Select Case uCaseToken
                    Case "SIN("
                        ArgumentList = "sin(X)"
                        HightlightArgument = "X"
                    Case "COS("
                        ArgumentList = "cos(X)"
                        HightlightArgument = "X"
                    Case "TAN("
                        ArgumentList = "tan(X)"
                        HightlightArgument = "X"
                    Case "COT("
                        ArgumentList = "cot(X)"
                        HightlightArgument = "X"
                    Case "SEC("
                        ArgumentList = "sec(X)"
                        HightlightArgument = "X"
                    Case "CSC("
                        ArgumentList = "csc(X)"
                        HightlightArgument = "X"
                End Select
            Case "ASIN(", "ACOS(", "ATAN(", "ACOT(", "ASEC(", "ACSC("
                Select Case uCaseToken
                    Case "ASIN("
                        ArgumentList = "asin(X)"
                        HightlightArgument = "X"
                    Case "ACOS("
                        ArgumentList = "acos(X)"
                        HightlightArgument = "X"
                    Case "ATAN("
                        ArgumentList = "atan(X)"
                        HightlightArgument = "X"
                    Case "ACOT("
                        ArgumentList = "acot(X)"
                        HightlightArgument = "X"
                    Case "ASEC("
                        ArgumentList = "asec(X)"
                        HightlightArgument = "X"
                    Case "ACSC("
                        ArgumentList = "acsc(X)"
                        HightlightArgument = "X"
                End Select
            Case "NOT(", "CPL("
                Select Case uCaseToken
                    Case "NOT("
                        ArgumentList = "not(X)"
                        HightlightArgument = "X"
                    Case "CPL("
                        ArgumentList = "cpl(X)"
                        HightlightArgument = "X"
                End Select
            Case "SINH(", "COSH(", "TANH(", "COTH(", "SECH(", "CSCH(", "ASINH(", "ACOSH(", "ATANH(", "ACOTH(", "ASECH(", "ACSCH("
                Select Case uCaseToken
                    Case "SINH("
                        ArgumentList = "sinh(X)"
                        HightlightArgument = "X"
                    Case "COSH("
                        ArgumentList = "cosh(X)"
                        HightlightArgument = "X"
                    Case "TANH("
                        ArgumentList = "tanh(X)"
                        HightlightArgument = "X"
                    Case "COTH("
                        ArgumentList = "coth(X)"
                        HightlightArgument = "X"
                    Case "SECH("
                        ArgumentList = "sech(X)"
                        HightlightArgument = "X"
                    Case "CSCH("
                        ArgumentList = "csch(X)"
                        HightlightArgument = "X"
                    Case "ASINH("
                        ArgumentList = "asinh(X)"
                        HightlightArgument = "X"
                    Case "ACOSH("
                        ArgumentList = "acosh(X)"
                        HightlightArgument = "X"
                    Case "ATANH("
                        ArgumentList = "atanh(X)"
                        HightlightArgument = "X"
                    Case "ACOTH("
                        ArgumentList = "acoth(X)"
                        HightlightArgument = "X"
                    Case "ASECH("
                        ArgumentList = "asech(X)"
                        HightlightArgument = "X"
                    Case "ACSCH("
                        ArgumentList = "acsch(X)"
                        HightlightArgument = "X"
                End Select
            Case "SSD(", "SD(", "MEDIAN(", "MEAN(", "SUMX2(", "SUMX(", "MD(", "AVD(", "GM(", "DSQ(", "MAX(", "MIN(", "N(", "NPR(", "NCR(", "NORM(", "INVNORM("

                Select Case uCaseToken
                    Case "NCR("
                        ArgumentList = "NCR(n,r)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "n"
                            Case 2
                                HightlightArgument = "r"
                        End Select
                    Case "NPR("
                        ArgumentList = "NPR(n,r)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "n"
                            Case 2
                                HightlightArgument = "r"
                        End Select
                    Case "NORM("
                        ArgumentList = "NORM(X)"
                        HightlightArgument = "X"
                    Case "INVNORM("
                        ArgumentList = "INVNORM(X)"
                        HightlightArgument = "X"

                End Select
            Case "NPER(", "RATE(", "PV(", "PMT(", "FV(", "PPMT(", "SYD(", "SLN(", "DDB("
                Select Case uCaseToken
                    Case "NPER("
                        ArgumentList = "nper(rate,pmt,pv,fv,beg/end)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "rate"
                            Case 2
                                HightlightArgument = "pmt"
                            Case 3
                                HightlightArgument = "pv"
                            Case 4
                                HightlightArgument = "fv"
                            Case 5
                                HightlightArgument = "beg/end"
                        End Select
                    Case "RATE("
                        ArgumentList = "rate(nper,pmt,pv,fv,beg/end)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "nper"
                            Case 2
                                HightlightArgument = "pmt"
                            Case 3
                                HightlightArgument = "pv"
                            Case 4
                                HightlightArgument = "fv"
                            Case 5
                                HightlightArgument = "beg/end"
                        End Select
                    Case "PV("
                        ArgumentList = "pv(rate,nper,pmt,fv,beg/end)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "rate"
                            Case 2
                                HightlightArgument = "nper"
                            Case 3
                                HightlightArgument = "pmt"
                            Case 4
                                HightlightArgument = "fv"
                            Case 5
                                HightlightArgument = "beg/end"
                        End Select

                    Case "PMT("
                        ArgumentList = "pmt(rate,nper,pv,fv,beg/end)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "rate"
                            Case 2
                                HightlightArgument = "nper"
                            Case 3
                                HightlightArgument = "pv"
                            Case 4
                                HightlightArgument = "fv"
                            Case 5
                                HightlightArgument = "beg/end"
                        End Select
                    Case "FV("
                        ArgumentList = "fv( rate,nper,pmt,pv,beg/end)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "rate"
                            Case 2
                                HightlightArgument = "nper"
                            Case 3
                                HightlightArgument = "pmt"
                            Case 4
                                HightlightArgument = "pv"
                            Case 5
                                HightlightArgument = "beg/end"
                        End Select
                    Case "PPMT("
                        ArgumentList = "ppmt(rate,per,nper,pv,fv,beg/end)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "rate"
                            Case 2
                                HightlightArgument = "per"
                            Case 3
                                HightlightArgument = "nper"
                            Case 4
                                HightlightArgument = "pv"
                            Case 5
                                HightlightArgument = "fv"
                            Case 6
                                HightlightArgument = "beg/end"
                        End Select
                    Case "SYD("
                        ArgumentList = "syd(cost,salvage,life,period)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "cost"
                            Case 2
                                HightlightArgument = "salvage"
                            Case 3
                                HightlightArgument = "life"
                            Case 4
                                HightlightArgument = "period"
                        End Select
                    Case "SLN("
                        ArgumentList = "sln(cost,salvage,life)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "cost"
                            Case 2
                                HightlightArgument = "salvage"
                            Case 3
                                HightlightArgument = "life"
                        End Select
                    Case "DDB("
                        ArgumentList = "ddb(cost,salvage,life,period)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "cost"
                            Case 2
                                HightlightArgument = "salvage"
                            Case 3
                                HightlightArgument = "life"
                            Case 4
                                HightlightArgument = "period"
                        End Select
                End Select
            Case "DET(", "ADJ(", "TRA(", "INV(", "MDET(", "EIGV(", "EIGL(", "SOLV(", "FNRM(", "RANK("

                Select Case uCaseToken
                    Case "DET("
                        ArgumentList = "det(square matrix)"
                        HightlightArgument = "square matrix"
                    Case "ADJ("
                        ArgumentList = "adj(square matrix)"
                        HightlightArgument = "square matrix"
                    Case "TRA("
                        ArgumentList = "tra(matrix)"
                        HightlightArgument = "matrix"
                    Case "INV("
                        ArgumentList = "inv(square matrix)"
                        HightlightArgument = "square matrix"
                    Case "EIGV("
                        ArgumentList = "eigv(matrix)"
                        HightlightArgument = "matrix"
                    Case "EIGL("
                        ArgumentList = "eigl(matrix)"
                        HightlightArgument = "matrix"
                    Case "SOLV("
                        ArgumentList = "solv(Ax matrix ,B matrix)"
                        Select Case ArgumentValue
                            Case 1
                                HightlightArgument = "Ax matrix"
                            Case 2
                                HightlightArgument = "B matrix"
                        End Select
                    Case "FNRM("
                        ArgumentList = "fnrm(matrix)"
                        HightlightArgument = "matrix"
                    Case "RANK("
                        ArgumentList = "rank(matrix)"
                        HightlightArgument = "matrix"
                End Select
            ' Unknown names, plain variables and an empty stack give no tip.
            Case Else
                ArgumentList = ""
                HightlightArgument = ""
        End Select

    End Sub
    ''' <summary>
    ''' Lookahead only; mPosition is not changed. Returns True when the next text starts a number, a
    ''' built-in function name or a "[" matrix, that is, a value that may follow another with the
    ''' multiplication sign left out.
    ''' </summary>
    Private Function IsMultiplayer() As Boolean
        Dim nextPosition As Integer ' next position
        Dim decimalFound As Boolean
        Dim numFound As Boolean
        Dim symbol As String

        nextPosition = mPosition

        'test if we have a number: a digit ora decimal separator
        numFound = False
        If (IsNumeric(Mid(mExpression, nextPosition, 1))) Or Mid(mExpression, nextPosition, 1) = decimalSeparator Then
            numFound = True
            nextPosition = nextPosition + 1
            decimalFound = False

            'read more numbers
            Do While IsNumeric(Mid(mExpression, nextPosition, 1)) Or _
            Mid(mExpression, nextPosition, 1) = decimalSeparator Or _
            Mid(mExpression, nextPosition, 2) = "E+" Or _
            Mid(mExpression, nextPosition, 2) = "e+" Or _
            Mid(mExpression, nextPosition, 2) = "E-" Or _
            Mid(mExpression, nextPosition, 2) = "e-"


                ' On a second decimal separator the function exits before numFound is assigned to
                ' the result, so it returns False.
                If Mid(mExpression, nextPosition, 1) = decimalSeparator Then
                    If decimalFound = False Then
                        decimalFound = True
                    Else
                        'break on second occurrence of separator
                        Exit Function
                    End If
                End If
                'sequence for mantissa is ddd.dddE+dd
                'we track the mantissa - to signal exit of repeated "."-loop
                'we also track the position - to test for "." - character
                'and to keep account of the current position (to repeat)
                'the loop doesn't break on second occurance of "." or mantissa
                'but that is caught be the subsequent call to numExp (which
                'will break on the second "." or mantissa by itself
                If Mid(mExpression, nextPosition, 2) = "E+" Or _
                Mid(mExpression, nextPosition, 2) = "e+" Or _
                Mid(mExpression, nextPosition, 2) = "E-" Or _
                Mid(mExpression, nextPosition, 2) = "e-" Then
                    nextPosition = nextPosition + 2
                Else
                    nextPosition = nextPosition + 1
                End If
            Loop
        Else

            If IsLetter(Mid(mExpression, nextPosition, 1)) Then
                'test for defined function
                nextPosition = nextPosition + 1
                'read more symbol characters
                Do While nextPosition <= Len(mExpression)
                    If IsValidSymbolCharacter(Mid(mExpression, nextPosition, 1)) Then
                        nextPosition = nextPosition + 1
                    Else
                        Exit Do
                    End If
                Loop
                'found symbol
                'check if symbol is builtin function name
                symbol = Mid(mExpression, mPosition, nextPosition - mPosition)
                ' Only names listed in IsBuiltInFunction count; a plain variable name does not.
                numFound = IsBuiltInFunction(symbol)
            Else
                'test for matrix declaration
                If (Mid(mExpression, nextPosition, 1)) = "[" Then
                    numFound = True
                End If
            End If
        End If

        IsMultiplayer = numFound
    End Function
    ''' <summary>
    ''' Comparison ignores case and surrounding blanks.
    ''' </summary>
    Private Function IsBuiltInFunction(ByRef name As String) As Boolean
        'returns true if name is includeded in the fw
        Dim ucaseName As String
        ucaseName = UCase(Trim(name))
        Select Case ucaseName
            Case "EXP", "LOG", "LOG2", "LOG10", "ABS", "SGN", "SQR", "RND", "INT", "SQRT", "CUBE", "RECIP", "CROOT"
                '1 arguement functions
                IsBuiltInFunction = True
            Case "SIN", "COS", "TAN", "COT", "SEC", "CSC", "ASIN", "ACOS", "ATAN", "ACOT", "ASEC", "ACSC"
                '1 arguement trig functions
                IsBuiltInFunction = True
            Case "SINH", "COSH", "TANH", "COTH", "SECH", "CSCH", "ASINH", "ACOSH", "ATANH", "ACOTH", "ASECH", "ACSCH"
                '1 arguement hyperbolic functions
                IsBuiltInFunction = True
            Case "SSD", "SD", "MEDIAN", "MEAN", "SUMX2", "SUMX", "MD", "AVD", "GM", "DSQ", "MAX", "MIN", "N", "NPR", "NCR", "NORM", "INVNORM"
                'statistical functions
                IsBuiltInFunction = True
            Case "NPER", "RATE", "PV", "PMT", "FV", "PPMT", "SYD", "SLN", "DDB"
                'financial functions
                IsBuiltInFunction = True
            Case "DET", "ADJ", "TRA", "INV", "MDET", "EIGV", "EIGL", "SOLV", "FNRM", "RANK"
                'LinearAlgebra
                IsBuiltInFunction = True
            Case "NOT", "CPL"
                'bitwise functions
                IsBuiltInFunction = True
            Case "TIP", "TIP1"
                'extras
                IsBuiltInFunction = True

            Case Else
                IsBuiltInFunction = False
        End Select

    End Function


End Class
