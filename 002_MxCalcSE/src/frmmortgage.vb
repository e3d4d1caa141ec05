' Collects loan inputs in six text boxes, keeps them numeric through KeyPress and TextChanged
' filters, and on MenuItem1 passes the parsed values to a new Clsmortgage instance. Its Calculate
' must run first; then each period's values are pulled one index at a time into a DataTable bound
' to the grid. Clicking a grid row shows that row in a message box, MenuItem2 blanks the inputs
' and hides the results, and MenuItem3 toggles the results through flap11. Closing the form shows
' Module2.obj_main1 again.
Option Strict Off
Option Explicit On
Public Class frmmortgage
    Inherits System.Windows.Forms.Form
    Private WithEvents X As Clsmortgage
    ''' <summary>
    ''' Toggle state for MenuItem3: 0 means results are showing and the next click hides them, 1
    ''' means they are hidden and the next click recalculates. It is a String compared with numbers,
    ''' which Option Strict Off allows through implicit conversion.
    ''' </summary>
    Dim flap11 As String = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmmortgage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The toggle menu stays disabled until CreateTable has run, and the result controls stay
        ' hidden until then.
        MenuItem3.Enabled = False
        lblsim.Visible = False
        txtsi.Visible = False
        mflgrid.Visible = False
        txtloanamount.Focus()
        On Error GoTo LoadHandler
        Exit Sub
LoadHandler:


        MsgBox(CStr(Err.Number) & " " & Err.Description & " " & "An Error Occurred In Class", MsgBoxStyle.Critical)
        Exit Sub

    End Sub
    Private Sub MenuItem1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem1.Click
        Try

            ' Trim makes whitespace-only boxes count as empty, so the single spaces written by
            ' MenuItem2 must be replaced before calculating. Style 16 is MsgBoxStyle.Critical.
            If Len(Trim(txtescrow.Text)) <= 0 Or Len(Trim(txtextra.Text)) <= 0 Or Len(Trim(txtloanamount.Text)) <= 0 Or Len(Trim(txtperiods.Text)) <= 0 Or Len(Trim(txtrate.Text)) <= 0 Or Len(Trim(txtterm.Text)) <= 0 Then
                MsgBox("Enter all the information", 16)
                Exit Sub
            End If
            ' The results are made visible before CreateTable builds the table.
            lblsim.Visible = True
            txtsi.Visible = True
            mflgrid.Visible = True
            Call CreateTable()
        Catch
            GoTo errhand
        End Try
        Exit Sub
errhand:

    End Sub
    Private Sub CreateTable()

        Try
            'Create new DataTable.
            Dim myTable As DataTable = New DataTable("MyTable")

            'Create the typed columns in the DataTable.
            myTable.Columns.Add("#", Type.GetType("System.Int32"))

            myTable.Columns.Add("IntRate", Type.GetType("System.String"))
            myTable.Columns.Add("LoanAmt", Type.GetType("System.String"))
            myTable.Columns.Add("Payment", Type.GetType("System.String"))
            myTable.Columns.Add("AppPrinc", Type.GetType("System.String"))
            myTable.Columns.Add("AppInt", Type.GetType("System.String"))
            myTable.Columns.Add("TotInt", Type.GetType("System.String"))
            myTable.Columns.Add("TotPrinci", Type.GetType("System.String"))
            myTable.Columns.Add("TotExtra", Type.GetType("System.String"))
            'Create a DataRow for each period and add it to
            'the DataTable.

            Dim row As DataRow
            Dim varextern As String = "dim"

            X = New Clsmortgage
            Dim iter As Long
            Dim mincount As Long = CLng(Trim(txtterm.Text))
            Dim TotalCount As Long
            ' The row limit is term times periods per year. For example, term 30 and periods 12
            ' give 360, and term 2.5 with periods 12 gives 30. CLng rounds any fractional product.
            TotalCount = CLng(CDbl(Trim(txtterm.Text)) * CLng(Trim(txtperiods.Text)))


            ' Calculate must run before any Get call. Its arguments are rate, term, periods, loan
            ' amount, extra, escrow and the row limit.
            Call X.Calculate(CDbl(Trim(txtrate.Text)), CDbl(Trim(txtterm.Text)), CLng(Trim(txtperiods.Text)), CDbl(Trim(txtloanamount.Text)), CDbl(Trim(txtextra.Text)), CDbl(Trim(txtescrow.Text)), TotalCount)

            Dim dset As New System.Data.DataSet("CustomerOrders")
            For iter = 1 To TotalCount
                ' Each Get call with the period index loads that period's value into the matching
                ' var field read below, so all eight calls must come before the row is filled.
                Call X.GetInterestRate(iter)
                Call X.GetLoanAmount(iter)
                Call X.GetPayment(iter)
                Call X.GetPrincipalPayment(iter)
                Call X.GetInterestPayment(iter)
                Call X.GetTotalInterestPaid(iter)
                Call X.GetTotalPrincipalPaid(iter)
                Call X.GetTotalExtraPrincipal(iter)
                row = myTable.NewRow()

                row(0) = iter
                ' Values are rounded to two decimals and then stored in String columns, so the
                ' grid holds text rather than numbers.
                row(1) = Math.Round(X.varinterestRate, 2)
                row(2) = Math.Round(X.varLoanAmount, 2)

                row(3) = Math.Round(X.varPayment, 2)

                row(4) = Math.Round(X.varPrincipalPayment, 2)
                row(5) = Math.Round(X.varInterestPayment, 2)
                row(6) = Math.Round(X.varTotalInterestPaid, 2)
                row(7) = Math.Round(X.varTotalPrincipalPaid, 2)
                row(8) = Math.Round(X.varTotalExtraPrincipal, 2)

                myTable.Rows.Add(row)
                ' Under Option Strict Off the String cell is converted for this comparison. The
                ' loop stops at the first period whose rounded balance is 0, so extra principal
                ' can give fewer rows than TotalCount.
                If row(2) = 0 Then
                    Exit For
                End If
            Next
            'Add DataTable to the DataSet.
            dset.Tables.Add(myTable)

            'Bind a Windows.Forms DataGrid control to the DataTable.
            Me.mflgrid.DataSource = dset.Tables("MyTable")
            ' Saved interest is read only after all periods are fetched, and it is shown in txtsi.
            Call X.GetSavedInterest()
            txtsi.Text = X.varSavedInterest
        Catch
        End Try

        ' These lines run after the Try block whether or not it completed.
        MenuItem3.Enabled = True
        ' Resetting to 0 makes the next MenuItem3 click hide the freshly shown results.
        flap11 = 0

    End Sub
    Private Sub MenuItem2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem2.Click
        Try

            ' The single spaces pass the TextChanged filters unchanged, because their trimmed
            ' length is 0.
            txtloanamount.Text = " "
            txtperiods.Text = " "
            txtescrow.Text = " "
            txtterm.Text = " "
            txtrate.Text = ""
            txtextra.Text = " "
            txtsi.Text = ""
            lblsim.Visible = False
            txtsi.Visible = False
            mflgrid.Visible = False
            MenuItem3.Enabled = False
            Exit Sub
        Catch
            Exit Sub
        End Try
    End Sub

    Function IsEven(ByVal iNUM As Long) As Boolean
        On Error GoTo LoadHandler
        ' Return leaves the function before the handler label is reached. A negative odd number
        ' gives -1 here, so it counts as odd.
        Return iNUM Mod 2 = 0

LoadHandler:

        MsgBox(CStr(Err.Number) & " " & Err.Description & " " & "An Error Occurred In Class", MsgBoxStyle.Critical)
        Exit Function
    End Function

    Private Sub txtescrow_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtescrow.TextChanged

        Try

            ' When the trimmed text is not numeric, one character is cut using the untrimmed
            ' length. Setting Text raises TextChanged again, so the cut repeats until the text is
            ' numeric or empty. For example, a pasted "ab" becomes "a" and then "".
            If Not IsNumeric(Trim(txtescrow.Text)) Then

                If Len(Trim(txtescrow.Text)) > 0 Then

                    txtescrow.Text = Mid(Trim(txtescrow.Text), 1, Len(txtescrow.Text) - 1)

                End If

            End If
        Catch
        End Try
    End Sub
    Private Sub txtextra_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtextra.TextChanged

        Try

            ' Same trimming filter as txtescrow.
            If Not IsNumeric(Trim(txtextra.Text)) Then

                If Len(Trim(txtextra.Text)) > 0 Then

                    txtextra.Text = Mid(Trim(txtextra.Text), 1, Len(txtextra.Text) - 1)

                End If

            End If
        Catch
        End Try
    End Sub
    Private Sub txtloanamount_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtloanamount.TextChanged

        Try
            ' Same trimming filter as txtescrow.
            If Not IsNumeric(Trim(txtloanamount.Text)) Then

                If Len(Trim(txtloanamount.Text)) > 0 Then

                    txtloanamount.Text = Mid(Trim(txtloanamount.Text), 1, Len(txtloanamount.Text) - 1)

                End If

            End If
        Catch
        End Try
    End Sub
    Private Sub txtperiods_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtperiods.TextChanged
        Try

            ' Same trimming filter as txtescrow.
            If Not IsNumeric(Trim(txtperiods.Text)) Then

                If Len(Trim(txtperiods.Text)) > 0 Then

                    txtperiods.Text = Mid(Trim(txtperiods.Text), 1, Len(txtperiods.Text) - 1)

                End If

            End If
        Catch
        End Try
    End Sub
    Private Sub txtrate_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtrate.TextChanged
        Try
            ' Same trimming filter as txtescrow.
            If Not IsNumeric(Trim(txtrate.Text)) Then

                If Len(Trim(txtrate.Text)) > 0 Then

                    txtrate.Text = Mid(Trim(txtrate.Text), 1, Len(txtrate.Text) - 1)

                End If

            End If
        Catch
        End Try
    End Sub
    Private Sub txtsi_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtsi.TextChanged
        Try

            ' Same trimming filter, applied to the saved-interest box that CreateTable fills.
            If Not IsNumeric(Trim(txtsi.Text)) Then

                If Len(Trim(txtsi.Text)) > 0 Then

                    txtsi.Text = Mid(Trim(txtsi.Text), 1, Len(txtsi.Text) - 1)

                End If

            End If
        Catch
        End Try
    End Sub
    Private Sub txtterm_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtterm.TextChanged
        Try

            ' Same trimming filter as txtescrow.
            If Not IsNumeric(Trim(txtterm.Text)) Then

                If Len(Trim(txtterm.Text)) > 0 Then

                    txtterm.Text = Mid(Trim(txtterm.Text), 1, Len(txtterm.Text) - 1)

                End If

            End If
        Catch
        End Try
    End Sub
    Private Sub x_CurrentCount(ByVal Count As Long)
        On Error GoTo LoadHandler
        Exit Sub

LoadHandler:
        MsgBox(CStr(Err.Number) & " " & Err.Description & " " & "An Error Occurred In Class", MsgBoxStyle.Critical)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Get detailed information after click on the table
    ''' </summary>
    Private Sub mflgrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mflgrid.Click
        Dim sMessage As String
        Try
            ' A negative index means no row is selected, so no details are shown.
            If mflgrid.CurrentRowIndex < 0 Then Exit Sub
            ' Item(row, column) follows the column order built in CreateTable, from 0 for the
            ' period number to 8 for total extra.
            sMessage = String.Concat("#  ", mflgrid.Item(mflgrid.CurrentRowIndex, 0), vbCrLf, "Interest Rate = ", mflgrid.Item(mflgrid.CurrentRowIndex, 1), vbCrLf, "Loan Amount = ", mflgrid.Item(mflgrid.CurrentRowIndex, 2), vbCrLf, "Payment = ", mflgrid.Item(mflgrid.CurrentRowIndex, 3), vbCrLf, "Applied Principal = ", mflgrid.Item(mflgrid.CurrentRowIndex, 4), vbCrLf, "Applied Interest = ", mflgrid.Item(mflgrid.CurrentRowIndex, 5), vbCrLf, "Total Interest = ", mflgrid.Item(mflgrid.CurrentRowIndex, 6), vbCrLf, "Total Principal = ", mflgrid.Item(mflgrid.CurrentRowIndex, 7), vbCrLf, "Total Extra = ", mflgrid.Item(mflgrid.CurrentRowIndex, 8), vbCrLf)
            MsgBox(sMessage)
        Catch
            Exit Sub
        End Try
    End Sub
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' The first click after a calculation hides the results. The second click calls
        ' MenuItem1_Click, which revalidates the current inputs and rebuilds the table.
        If flap11 = 0 Then
            lblsim.Visible = False
            txtsi.Visible = False
            mflgrid.Visible = False
            flap11 = 1
        ElseIf flap11 = 1 Then
            Call MenuItem1_Click(sender, e)
            flap11 = 0
        End If

    End Sub

    Private Sub frmmortgage_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Exceptions are ignored so the close is never blocked by re-showing the main form.
            Module2.obj_main1.Show()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Only digits, backspace and one decimal separator are accepted, and the separator comes from
    ''' Module2. Setting e.Handled blocks the key, so a minus sign or letters cannot be typed,
    ''' though pasted text still reaches the TextChanged filters.
    ''' </summary>
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtterm.KeyPress, txtrate.KeyPress, txtextra.KeyPress, txtescrow.KeyPress, txtperiods.KeyPress, txtloanamount.KeyPress
        Dim oControl As TextBox = CType(sender, TextBox)
        Dim sChar As String

        sChar = e.KeyChar.ToString

        If Char.IsDigit(e.KeyChar) Then
            'No problem 
        ElseIf sChar.Equals(Module2.decimalSeparator) Then
            'Search for a decimal separator.
            If InStr(oControl.Text, Module2.decimalSeparator) Then
                ' InStr returns a nonzero position when a separator is already present, and that
                ' counts as True, so a second separator is rejected.
                e.Handled = True
            Else
                If oControl.Text.Length = 0 Then
                    ' A separator typed into an empty box is replaced by "0" followed by the
                    ' separator, and the caret moves to the end so typing continues after it. In a
                    ' non-empty box the separator is left unhandled and typed normally.
                    e.Handled = True
                    oControl.Text = "0" & Module2.decimalSeparator
                    oControl.Select(oControl.Text.Length, 0)
                End If
            End If
        Else
            If e.KeyChar = vbBack Then
                'No problem
            Else
                e.Handled = True
            End If
        End If
    End Sub
End Class
