''' <summary>
''' Windows form that takes a principal, an annual interest rate and a term in years, and lists a
''' month-by-month repayment schedule in a grid. Key-press and text-change handlers keep the three
''' input boxes numeric. calcloan passes the inputs to a shared Clsmortgage object, reads back the
''' payment and each month's balance, and fills a DataTable bound to DataGrid1, along with the
''' payment and total-interest boxes. MenuItem3 stays disabled until a calculation passes
''' validation, then toggles between clearing the results and recomputing. Clicking a grid row shows
''' its values in a message box, and closing the form shows obj_main1.
''' </summary>
Public Class frmloan
    Dim i As Double
    Dim varrow As Double
    Dim varcol As Double

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' One Clsmortgage instance lives as long as the form; calcloan sets its principal, months and
    ''' rate again on each run before reading payment and balances.
    ''' </summary>
    Dim loantest As New Clsmortgage
    ''' <summary>
    ''' String holding 0 or 1 that drives MenuItem3: 0 means the next click clears the results and
    ''' shows Panel3, 1 means the next click recalculates.
    ''' </summary>
    Dim flap11 As String = 0

    Private Sub frmloan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txtprincipal.Focus()
            txtinterest.Text = ""
            txtprincipal.Text = ""
            txtyears.Text = ""

            ' Result controls stay hidden until calcloan shows them.
            DataGrid1.Visible = False
            Label4.Visible = False
            Label5.Visible = False
            txtpay.Visible = False
            txtint.Visible = False

            MenuItem3.Enabled = False

        Catch

        End Try
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        If (flap11 = 0) Then
            txtint.Text = ""
            txtpay.Text = ""

            DataGrid1.Visible = False
            Panel3.Visible = True
            Label4.Visible = False
            Label5.Visible = False
            txtpay.Visible = False
            txtint.Visible = False
            flap11 = 1
        ElseIf (flap11 = 1) Then
            ' The second click recomputes from the current inputs and returns the toggle to its
            ' clearing state.
            calcloan()
            flap11 = 0
        End If
    End Sub

    Private Sub txtprincipal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtprincipal.TextChanged
        Try
            If Not IsNumeric(Trim(txtprincipal.Text)) Then
                If Len(Trim(txtprincipal.Text)) > 0 Then
                    ' Keeps the trimmed text minus its last character, with the length measured
                    ' before trimming. Setting Text raises this handler again, so a pasted "1x2"
                    ' becomes "1x" and then "1", which is numeric and ends the chain.
                    txtprincipal.Text = Mid(Trim(txtprincipal.Text), 1, Len(txtprincipal.Text) - 1)
                End If
            End If
        Catch
            MsgBox("Invalid Input")
        End Try
    End Sub

    Private Sub txtinterest_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtinterest.TextChanged
        Try
            If Not IsNumeric(Trim(txtinterest.Text)) Then
                If Len(Trim(txtinterest.Text)) > 0 Then
                    ' Same trimming rule as the principal box, applied to the interest rate.
                    txtinterest.Text = Mid(Trim(txtinterest.Text), 1, Len(txtinterest.Text) - 1)
                End If
            End If
        Catch
            MsgBox("Invalid Input")
        End Try
    End Sub

    Private Sub txtyears_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtyears.TextChanged
        Try
            If Not IsNumeric(Trim(txtyears.Text)) Then
                If Len(Trim(txtyears.Text)) > 0 Then
                    ' Same trimming rule again, applied to the term in years.
                    txtyears.Text = Mid(Trim(txtyears.Text), 1, Len(txtyears.Text) - 1)
                End If
            End If
        Catch
            MsgBox("Invalid Input")
        End Try
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        calcloan()
        ' Resetting the toggle means the next MenuItem3 click clears these fresh results.
        flap11 = 0
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Application.Exit()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Try
            txtprincipal.Text = ""
            txtinterest.Text = ""
            txtyears.Text = ""
            txtint.Text = ""
            txtpay.Text = ""

            DataGrid1.Visible = False
            Panel3.Visible = True
            Label4.Visible = False
            Label5.Visible = False
            txtpay.Visible = False
            txtint.Visible = False
            ' Clears every input and output and disables MenuItem3 again; flap11 is left as it
            ' was.
            MenuItem3.Enabled = False
        Catch
        End Try
    End Sub

    Private Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.Click

        Try
            ' A negative index means no row is selected, so no details are shown.
            If (DataGrid1.CurrentRowIndex >= 0) Then
                Dim varflap As Integer = 0
                varflap = DataGrid1.CurrentRowIndex

                ' The five columns are read in the order calcloan fills them: month, balance,
                ' principal repaid so far, principal this month, interest this month.
                Dim StrMessage As String = "Month = " & DataGrid1.Item(varflap, 0) & vbCrLf & _
                                    "Balance = " & DataGrid1.Item(varflap, 1) & vbCrLf & _
                                                                "Towards Principal = " & DataGrid1.Item(varflap, 2) & vbCrLf & _
                                                                                           "Principal Paid = " & DataGrid1.Item(varflap, 3) & vbCrLf & _
                                                                                                                      "Interest Paid = " & DataGrid1.Item(varflap, 4)
                MsgBox(StrMessage)
            End If
        Catch

        End Try
    End Sub

    Private Sub calcloan()
        Try
            ' ------- Validate -------------------
            If (Len(Trim(txtprincipal.Text)) <= 0 Or Len(Trim(txtinterest.Text)) <= 0 Or Len(Trim(txtyears.Text)) <= 0) Then
                MsgBox("Enter all the inforamtion", 16)
                ' Exit Sub returns before the MenuItem3 enable at the end, so a blank field never
                ' enables the toggle.
                Exit Sub
            Else

                Dim myDataSet As New DataSet("CustomerOrders")
                Dim myDataTable As New DataTable("MyTable")
                Dim varmonths As Integer
                Dim varrow As Integer
                Dim balprinci As Double
                Dim iRow As DataRow
                Dim intmon As String
                ' Only the month column is numeric; the money columns receive rounded values
                ' stored as strings.
                myDataTable.Columns.Add("Mth", System.Type.GetType("System.Int32"))
                myDataTable.Columns.Add("Bal", System.Type.GetType("System.String"))
                myDataTable.Columns.Add("TowordsPrinci", System.Type.GetType("System.String"))
                myDataTable.Columns.Add("PrinciPd", System.Type.GetType("System.String"))
                myDataTable.Columns.Add("IntPd", System.Type.GetType("System.String"))
                DataGrid1.Visible = True
                Label4.Visible = True
                Label5.Visible = True
                txtpay.Visible = True
                txtint.Visible = True
                Label6.Visible = True
                Label7.Visible = True
                Label8.Visible = True
                Dim IntpaidAccumu As Double
                Dim varc As Double

                ' The years are turned into months before rounding, so "2.5" years is 30 months.
                varmonths = CInt(CDbl(Trim(txtyears.Text)) * 12)
                loantest.principal = CDbl(txtprincipal.Text)
                ' All three inputs are set before anything is read back; the months value read
                ' next becomes the loop bound intmon.
                loantest.PropertyLetmonths(varmonths)
                loantest.annualinterestrate = CDbl(txtinterest.Text)
                loantest.PropertyGetmonths()
                intmon = System.Math.Round(loantest.months, 2)

                loantest.PropertyGetpayment()
                ' The displayed payment is rounded, while varc keeps the unrounded payment from a
                ' second request, so each month's interest uses the full value.
                txtpay.Text = System.Math.Round(loantest.payment, 2)
                loantest.PropertyGetpayment()
                varc = loantest.payment
                ' amortize runs before any balance is fetched; the loop then asks for balances by
                ' month number.
                loantest.amortize()
                Panel3.Visible = False
                IntpaidAccumu = 0
                i = 1
                ' Rows are added while the month count is at most the term; i moves only when a
                ' row is added. The loop also stops early after the month whose rounded balance is
                ' zero or less, so the month that pays the loan off is listed and counted.
                While i <= intmon
                    'Fill the table
                    varcol = 0
                    varrow += 1
                    ' balprinci is the balance for month varrow; the next call loads the balance
                    ' for month varrow - 1 into Bal.
                    loantest.PropertyGetbalance(varrow)
                    balprinci = loantest.balance
                    loantest.PropertyGetbalance(varrow - 1)

                    Dim Bal, principalpaid As Double
                    Bal = loantest.balance

                    iRow = myDataTable.NewRow()

                    If varrow > 1 And System.Math.Round(Bal, 2) <= 0 Then
                        Exit While
                    Else
                        iRow.Item(0) = varrow
                        varcol = varcol + 1
                        iRow.Item(1) = System.Math.Round(balprinci, 2)
                        varcol = varcol + 1
                        ' Principal minus this month's balance is the principal repaid so far:
                        ' with 10000 borrowed and 9800 left, the column shows 200.
                        iRow.Item(2) = System.Math.Round(loantest.principal - balprinci, 2)
                        If varrow = 1 Then
                            ' The first month uses principal minus its balance rather than a
                            ' previous-month balance.
                            principalpaid = loantest.principal - balprinci
                            varcol = varcol + 1
                            iRow.Item(3) = System.Math.Round(principalpaid, 2)
                            varcol = varcol + 1
                            iRow.Item(4) = System.Math.Round(varc - principalpaid, 2)
                            IntpaidAccumu = System.Math.Round(varc - principalpaid, 2)
                        Else
                            loantest.PropertyGetbalance(varrow)
                            ' Later months take the drop between consecutive balances. If the
                            ' balance falls from 500 to 480 under a payment of 100, principal paid
                            ' is 20 and interest is 80.
                            principalpaid = Bal - loantest.balance

                            varcol = varcol + 1
                            iRow.Item(3) = System.Math.Round(principalpaid, 2)
                            varcol = varcol + 1
                            iRow.Item(4) = System.Math.Round(varc - principalpaid, 2)
                            ' The running interest total is rounded to cents after each month is
                            ' added, so txtint shows that stepwise-rounded sum.
                            IntpaidAccumu = System.Math.Round(IntpaidAccumu + varc - principalpaid, 2)

                        End If
                        i = i + 1
                        myDataTable.Rows.Add(iRow)
                    End If
                End While
                myDataSet.Tables.Add(myDataTable)
                ' Binding to the new table replaces any schedule from an earlier run.
                DataGrid1.DataSource = myDataSet.Tables("MyTable")


                txtint.Text = Math.Round(IntpaidAccumu, 2)

            End If
        Catch
        End Try
        ' Reached after a full run or after an exception past validation; the validation exit
        ' returns before this line.
        MenuItem3.Enabled = True
    End Sub

    Private Sub frmloan_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Shows obj_main1 again whenever this form closes; any exception from that is
            ' discarded.
            obj_main1.Show()
        Catch vb As Exception

        End Try

    End Sub

    'Prevents non numeric input
    Private Sub txt_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtprincipal.KeyPress, txtinterest.KeyPress, txtyears.KeyPress

        Dim txt_temp As TextBox = CType(sender, TextBox)
        Dim strKeyChar As String = e.KeyChar.ToString

        ' Digits are always accepted.
        If Char.IsDigit(e.KeyChar) Then
            'If KeyChar is an digit, leaves here
            Exit Sub
        End If

        ' A decimalSeparator is accepted once. A second one is blocked, and in an empty box it is
        ' replaced by "0" plus the separator, with the caret moved to the end. Any other key
        ' except backspace is blocked.
        If strKeyChar.Equals(decimalSeparator) Then
            'If KeyChar is the decimal separator
            If InStr(txt_temp.Text, decimalSeparator) <> 0 Then
                'If has already another decimal separator
                e.Handled = True
            ElseIf txt_temp.Text.Length = 0 Then
                'If is the first char
                e.Handled = True
                txt_temp.Text = "0" & decimalSeparator
                txt_temp.Select(txt_temp.Text.Length, 0)
            End If
        Else
            'If the KeyChar is not an digit
            If e.KeyChar = vbBack Then
                'If KeyChar is a backspace, let with no action
                Exit Sub
            End If
            'Ignores the KeyChar
            e.Handled = True
        End If
    End Sub
End Class
