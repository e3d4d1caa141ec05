' Computes loan payments and amortization schedules along two separate paths, with every method a
' Sub that leaves its result in a public field. The simple path sets the term in Mo and reads the
' principal and annualinterestrate fields. It then computes payment, builds a month-by-month
' balance table with amortize and reads it back with PropertyGetbalance. Calculate instead fills
' per-period arrays that add extra principal and escrow, raising CurrentCount as it goes. The Get
' methods then copy one element at a time into the matching var field.
Option Strict Off
Option Explicit On
Public Class Clsmortgage
    Public principal As Double
    Public annualinterestrate As Double
    Public months As Integer
    Public Years As Integer
    Public payment As Double
    Public balance As Double
    Public Mo As Integer
    Private Ba() As Double
    Public Structure Point
        Public x As Integer
        Public y As Integer
        Public Sub New(ByVal x As Integer, ByVal y As Integer)
            Me.x = x
            Me.y = y
        End Sub
    End Structure

    Private mvarRate() As Double
    Private mvarPayment() As Double
    Private mvarTerm() As Double
    Private mvarPrincipalPayment() As Double
    Private mvarInterestPayment() As Double
    Private mvarLoanAmount() As Double
    Private mvarTotalInterestPaid() As Double
    Private mvarTotalPrincipalPaid() As Double
    Private mvarTotalExtraPrincipal() As Double
    Private mvarSavedInterest As Double
    Private mvarCount As Double
    'Returning Values From Methods (Calculate & Count & GetInterestRate & GetPayment & _
    'GetTerm & GetPrincipalPayment & GetInterestPayment & GetLoanAmount & GetTotalInterestPaid & _
    'GetTotalPrincipalPaid & GetTotalExtraPrincipal & GetSavedInterest)
    Public varinterestRate As Double
    Public varPayment As Double
    Public varTerm As Double
    Public varPrincipalPayment As Double
    Public varInterestPayment As Double
    Public varLoanAmount As Double
    Public varTotalInterestPaid As Double
    Public varTotalPrincipalPaid As Double
    Public varTotalExtraPrincipal As Double
    Public varSavedInterest As Double
    Public varCount As Double
    Public varmthint As Double
    Public varmthpay As Double

    Private Left As Double
    Private Top As Double
    Private Right As Double
    Private Bottom As Double
    Private Const WM_USER As Double = &H400
    Private Const SB_GETRECT As Double = WM_USER + 10
    ''' <summary>
    ''' Raised once per period in Calculate, and again for every remaining period after an early
    ''' payoff, so the count still runs up to the full term.
    ''' </summary>
    Public Event CurrentCount(ByVal Count As Double)
    Public Sub PropertyLetmonths(ByVal M As Integer)
        Mo = M
    End Sub

    Public Sub PropertyGetmonths()
        months = Mo
    End Sub

    Public Sub PropertyLetyears(ByVal Y As Integer)
        Mo = Y * 12
    End Sub

    Public Sub PropertyGetyears()
        ' Mo / 12 is a Double rounded into the Integer Years with ties to even, so Mo = 30 gives
        ' 2.5 and Years = 2, and Mo = 18 gives 1.5 and Years = 2.
        Years = Mo / 12
    End Sub

    ''' <summary>
    ''' Uses the level-payment annuity formula with monthly rate I; e.g. 1200 at 12 percent over Mo
    ''' = 12 gives I = 0.01, (1.01)^-12 ≈ 0.8874 and payment ≈ 12 / 0.1126 ≈ 106.62.
    ''' </summary>
    Public Sub PropertyGetpayment()
        Dim I As Double
        ' A zero rate would make the formula below 0/0, so the principal is spread evenly over the
        ' months instead; a zero principal or term yields a payment of 0.
        If principal = 0 Or Mo = 0 Then
            payment = 0
        ElseIf annualinterestrate = 0 Then
            payment = principal / Mo
        Else
            I = annualinterestrate / 1200
            payment = -I * principal / ((I + 1) ^ ((-Mo)) - 1)
        End If
    End Sub

    ''' <summary>
    ''' Ba(0) holds the principal, and each later entry adds one month's interest to the previous
    ''' balance and subtracts payment, so PropertyGetpayment must run first.
    ''' </summary>
    Public Sub amortize()
        Dim count, mp As Double
        ReDim Ba(0)
        Ba(0) = principal
        mp = System.Math.Round(payment / 100 * 100, 2)
        ' Ends once a balance reaches zero or below, or after the term's months, so a payment that
        ' does not exceed the month's interest cannot keep the loop going.
        Do While Ba(count) > 0 And count < Mo
            count = count + 1
            ReDim Preserve Ba(count)
            ' Each step is rounded, so the stored balances stay in cents; e.g. 1000 at 12 percent
            ' becomes 1010, and a payment of 88.85 leaves 921.15.
            Ba(count) = System.Math.Round(Ba(count - 1) * (1 + annualinterestrate / 1200), 4)
            Ba(count) = System.Math.Round(Ba(count) - mp, 4)
            Ba(count) = System.Math.Round(Ba(count) / 100 * 100, 2)
        Loop
    End Sub

    ''' <summary>
    ''' N = 0, which is the principal, and any N past the last computed month give 0 rather than an
    ''' index error.
    ''' </summary>
    Public Sub PropertyGetbalance(ByVal N As Integer)
        If N > UBound(Ba) Or N < 1 Then
            balance = 0
        Else
            balance = Ba(N)
        End If
    End Sub
    'Class Functions
    Public Sub MonthlyPayment(ByVal dAMOUNT As Double, ByVal dRATE As Double, ByVal dYEARS As Double, ByVal dPERIODS As Double)
        On Error GoTo L1
        Dim MRATE As Double

        MRATE = dRATE / 100 / dPERIODS
        varmthpay = dAMOUNT * (MRATE * ((1 + MRATE) ^ (dYEARS * dPERIODS)) / ((1 + MRATE) ^ (dYEARS _
         * dPERIODS) - 1))
        ' A zero rate makes the formula above 0/0, so the amount is spread evenly over the periods.
        If MRATE = 0 Then varmthpay = dAMOUNT / (dYEARS * dPERIODS)

hell: Exit Sub
' The handler shows the error in a message box and resumes at hell, so the caller receives no
' exception.
L1: MsgBox(Err.Number & " " & Err.Description & " An Error Occurred In Class", MsgBoxStyle.Critical)
        Resume hell
    End Sub

    ''' <summary>
    ''' IMax receives the last period filled, which is below the term when extra principal pays the
    ''' loan off early; each call re-creates the arrays, and index 0 stays unused.
    ''' </summary>
    Public Sub Calculate(ByVal Rate As Double, ByVal Years As Double, ByVal Periods As Double, ByVal LoanAmount As Double, _
    ByVal ExtraPrincipal As Double, ByVal Escrow As Double, ByRef IMax As Double)
        Dim PrincipalPayment As Double
        Dim InterestPayment As Double
        Dim TotalInterestPaid As Double
        Dim TotalExtraPrincipal As Double
        Dim TotalPrincipalPaid As Double
        Dim Count As Double
        Dim TotalInterestNoExtra As Double
        Dim c As Double
        Dim pmt As Double


        On Error GoTo L1


        Count = Years * Periods
        mvarCount = Count
        ReDim mvarRate(Count)
        ReDim mvarPayment(Count)
        ReDim mvarTerm(Count)
        ReDim mvarPrincipalPayment(Count)
        ReDim mvarInterestPayment(Count)
        ReDim mvarLoanAmount(Count)
        ReDim mvarTotalInterestPaid(Count)
        ReDim mvarTotalPrincipalPaid(Count)
        ReDim mvarTotalExtraPrincipal(Count)

        'Determine the interest without Extras
        Dim pleft As Double
        pleft = LoanAmount
        ' Calculate reads these results from varmthint and varmthpay, so both calls must come
        ' before ipmt and pmt are set.
        MonthlyInterest(Rate, Periods)
        MonthlyPayment((LoanAmount), Rate, Years, Periods)
        Dim ipmt As Double
        Dim Escrow_perPeriod As Double

        Escrow_perPeriod = Escrow / Periods

        ipmt = varmthint

        pmt = varmthpay
        ' This pass uses no extra principal and only totals the interest over the full term, which
        ' is the baseline for mvarSavedInterest.
        For c = 1 To Count
            InterestPayment = pleft * ipmt
            PrincipalPayment = pmt - (pleft * ipmt)
            TotalInterestNoExtra = TotalInterestNoExtra + (pleft * ipmt)
            pleft = pleft - PrincipalPayment

        Next

        '''''''Initialize Variables'''''''''''
        PrincipalPayment = 0
        InterestPayment = 0
        TotalInterestPaid = 0
        c = 0
        pleft = LoanAmount
        For c = 1 To Count
            RaiseEvent CurrentCount(c)
            'calculate Payments for this period
            InterestPayment = pleft * ipmt
            TotalExtraPrincipal = TotalExtraPrincipal + ExtraPrincipal
            PrincipalPayment = (pmt + ExtraPrincipal) - (pleft * ipmt)
            TotalInterestPaid = TotalInterestPaid + (pleft * ipmt)

            'calculate New Balance
            pleft = pleft - PrincipalPayment
            'calculate total Principle Paid
            TotalPrincipalPaid = TotalPrincipalPaid + PrincipalPayment



            mvarRate(c) = ipmt
            mvarPayment(c) = pmt + Escrow_perPeriod
            mvarTerm(c) = Count
            mvarPrincipalPayment(c) = PrincipalPayment
            mvarInterestPayment(c) = InterestPayment
            mvarLoanAmount(c) = pleft
            mvarTotalExtraPrincipal(c) = TotalExtraPrincipal
            mvarTotalPrincipalPaid(c) = TotalPrincipalPaid
            mvarTotalInterestPaid(c) = TotalInterestPaid
            ' An overshoot is taken off the final principal payment and the balance is recorded as
            ' 0; e.g. with 300 left, rate 0.005 and pmt plus extra of 600, principal is 598.5,
            ' pleft is -298.5 and the stored principal is 300.
            If pleft < 0 Or c = Count Then
                mvarLoanAmount(c) = 0
                mvarPrincipalPayment(c) = PrincipalPayment + pleft
                mvarSavedInterest = TotalInterestNoExtra - TotalInterestPaid
                For ct As Double = c To Count
                    RaiseEvent CurrentCount(ct)
                Next
                IMax = c
                Exit For
            End If
        Next
hell: Exit Sub
L1: MsgBox(Err.Number & " " & Err.Description & " An Error Occurred In Class", MsgBoxStyle.Critical)
        Resume hell
    End Sub

    Public Sub MonthlyInterest(ByVal dRATE As Double, ByVal dPERIODS As Double)
        On Error GoTo L1
        varmthint = dRATE / (dPERIODS * 100)
        Exit Sub
hell: Exit Sub
L1: MsgBox(Err.Number & " " & Err.Description & " An Error Occurred In Class", MsgBoxStyle.Critical)
        Resume hell
    End Sub


    Public Sub Clear()
        On Error GoTo L1
        Exit Sub
hell: Exit Sub
L1: MsgBox(Err.Number & " " & Err.Description & " An Error Occurred In Class", MsgBoxStyle.Critical)
        Resume hell
    End Sub

    Public Sub Count()
        varCount = mvarCount
    End Sub


    ''' <summary>
    ''' Each Get method copies one element of Calculate's arrays into its var field; meaningful
    ''' indexes run 1 to IMax, and these methods have no error handler, so an index beyond Count
    ''' raises an exception.
    ''' </summary>
    Public Sub GetTotalPrincipalPaid(ByVal Index As Double)
        varTotalPrincipalPaid = mvarTotalPrincipalPaid(Index)
    End Sub

    Public Sub GetTotalExtraPrincipal(ByVal Index As Double)
        varTotalExtraPrincipal = mvarTotalExtraPrincipal(Index)
    End Sub

    Public Sub GetTotalInterestPaid(ByVal Index As Double)
        varTotalInterestPaid = mvarTotalInterestPaid(Index)
    End Sub


    Public Sub GetInterestPayment(ByVal Index As Double)
        varInterestPayment = mvarInterestPayment(Index)
    End Sub

    Public Sub GetPrincipalPayment(ByVal Index As Double)
        varPrincipalPayment = mvarPrincipalPayment(Index)
    End Sub

    Public Sub GetTerm(ByVal Index As Double)
        varTerm = mvarTerm(Index)
    End Sub

    Public Sub GetPayment(ByVal Index As Double)
        varPayment = mvarPayment(Index)
    End Sub
    Public Sub GetInterestRate(ByVal Index As Double)
        varinterestRate = mvarRate(Index)
    End Sub


    Public Sub GetLoanAmount(ByVal Index As Double)
        varLoanAmount = mvarLoanAmount(Index)
    End Sub

    Public Sub GetSavedInterest()
        varSavedInterest = mvarSavedInterest
    End Sub
End Class
