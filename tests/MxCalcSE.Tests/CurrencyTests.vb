Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Reflection

''' <summary>
''' The currency window (Webmoney): a conversion with the shipped rates, and its Update key against
''' the quotes stand-in (stubs/quotes/quotes.py) run on loopback as the HTTP proxy. Both rate files
''' next to the program are put back after each test.
''' </summary>
Public Class CurrencyTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.GetDirectoryName(GetType(Webmoney).Assembly.Location)
    Private ReadOnly saved As String() = {File.ReadAllText(Path.Combine(dir, "MxCalcSECurrency.xml")), File.ReadAllText(Path.Combine(dir, "MxCalcData.xml"))}
    Private ReadOnly w As New Webmoney()

    Public Sub New()
        w.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        w.Dispose()
        File.WriteAllText(Path.Combine(dir, "MxCalcSECurrency.xml"), saved(0))
        File.WriteAllText(Path.Combine(dir, "MxCalcData.xml"), saved(1))
    End Sub

    ' The window's controls are Friend: reached by name.
    Private Function Ctl(ByVal name As String) As Control
        Return GetType(Webmoney).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(w)
    End Function

    Private Function Rate(ByVal code As String) As Double
        Dim ds As New DataSet()
        ds.ReadXml(Path.Combine(dir, "MxCalcSECurrency.xml"))
        Return Double.Parse(ds.Tables("Currency").Rows(0)(code), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Chooses USD, EUR and JPY from the list and types 100 into the base box.</summary>
    Private Sub Convert100()
        ' Each slot first gets another code, so choosing the wanted one always changes the selection.
        For Each pick As String() In {New String() {"btnbase", "ALL", "USD"}, New String() {"btncurr1", "ALL", "EUR"}, New String() {"btncurr2", "ALL", "JPY"}}
            For Each code As String In {pick(1), pick(2)}
                CType(Ctl(pick(0)), Button).PerformClick()
                Dim list As ListBox = Ctl("lstcurrency")
                For i As Integer = 0 To list.Items.Count - 1
                    If list.Items(i).ToString().Contains("(" & code & ")") Then list.SelectedIndex = i
                Next
            Next
        Next
        Ctl("TextBox1").Focus()
        Ctl("TextBox1").Text = "100"
        Assert.Equal(Math.Round(100 * Rate("EUR") / Rate("USD"), 3), CDbl(Ctl("TextBox2").Text))
        Assert.Equal(Math.Round(100 * Rate("JPY") / Rate("USD"), 3), CDbl(Ctl("TextBox3").Text))
    End Sub

    ''' <summary>The connection check goes to the stand-in, the quotes request to a port where nothing listens.</summary>
    Private Class QuotesUnreachable
        Implements IWebProxy
        Public Stub As Uri
        Public Property Credentials As ICredentials Implements IWebProxy.Credentials

        Public Function GetProxy(ByVal destination As Uri) As Uri Implements IWebProxy.GetProxy
            Return If(destination.Host = "m.yahoo.com", Stub, New Uri("http://127.0.0.1:9"))
        End Function

        Public Function IsBypassed(ByVal host As Uri) As Boolean Implements IWebProxy.IsBypassed
            Return False
        End Function
    End Class

    ''' <summary>Presses the Update key (the keypad key the window dispatches as "btn_0").</summary>
    Private Function PressUpdate() As List(Of String)
        Using dialogs As New DialogHelper()
            Dim key As Control = w.Controls.OfType(Of PictureButton)().Single(Function(k) k.Text = "btn_0")
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(key, {EventArgs.Empty})
            Return dialogs.Seen
        End Using
    End Function

    <Fact>
    Public Sub Converts100_AndTotalsAddUp()
        Convert100()
        For Each col As String() In {New String() {"TextBox12", "TextBox1", "TextBox6", "TextBox9"}, New String() {"TextBox11", "TextBox2", "TextBox5", "TextBox8"}, New String() {"TextBox10", "TextBox3", "TextBox4", "TextBox7"}}
            Assert.Equal(Math.Round(Val(Ctl(col(1)).Text) + Val(Ctl(col(2)).Text) + Val(Ctl(col(3)).Text), 3), CDbl(Ctl(col(0)).Text))
        Next
    End Sub

    ''' <summary>On opening (USD, EUR, GBP from the data file) 100 USD converts with the stored rates.</summary>
    <Fact>
    Public Sub Opening_ConvertsWithTheStoredRates()
        Ctl("TextBox1").Focus()
        Ctl("TextBox1").Text = "100"
        Assert.Equal(Math.Round(100 * Rate("EUR") / Rate("USD"), 3), CDbl(Ctl("TextBox2").Text))
    End Sub

    ''' <summary>
    ''' With the stand-in: "Currency updated", its rates stored, the update time kept, conversions
    ''' with the new rates. When only the quotes fail: the failure told, the progress panel gone and
    ''' the rates kept. Once it is gone: the missing-Internet message, and the rates stay.
    ''' </summary>
    <Fact>
    Public Sub Update_TakesTheServicesRates_AndKeepsThemWithoutIt()
        Dim stub As String = Path.GetFullPath(Path.Combine(dir, "../../../../../stubs/quotes/quotes.py"))
        Dim table As New Dictionary(Of String, Double)
        For Each line As String In File.ReadAllLines(Path.Combine(Path.GetDirectoryName(stub), "rates.txt"))
            If Not line.StartsWith("#") Then table(line.Split(" "c)(0)) = Double.Parse(line.Split(" "c)(1), CultureInfo.InvariantCulture)
        Next
        Dim proxy As Process = Process.Start(New ProcessStartInfo("python3", """" & stub & """ 0") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim before As IWebProxy = WebRequest.DefaultWebProxy
        Dim started As DateTime = Now.AddSeconds(-1)
        Try
            WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CInt(proxy.StandardOutput.ReadLine().Split(":"c).Last()))
            Assert.Equal({"Currency updated"}, PressUpdate())
            For Each code As String In {"EUR", "JPY", "GBP"}
                Assert.InRange(Rate(code) / (table(code) / table("USD")), 0.99999, 1.00001)
            Next
            Dim ds As New DataSet()
            ds.ReadXml(Path.Combine(dir, "MxCalcData.xml"))
            Assert.InRange(DateTime.Parse(ds.Tables("CURRENCY").Rows(0)("updatetime"), New CultureInfo("en-US")), started, Now)
            Convert100()

            Dim stored As String = File.ReadAllText(Path.Combine(dir, "MxCalcSECurrency.xml"))
            WebRequest.DefaultWebProxy = New QuotesUnreachable With {.Stub = CType(WebRequest.DefaultWebProxy, WebProxy).Address}
            Assert.Equal("Currency not updated", PressUpdate().Last())
            Assert.False(Ctl("pnl_web").Visible)
            Assert.Equal(stored, File.ReadAllText(Path.Combine(dir, "MxCalcSECurrency.xml")))

            proxy.Kill()
            proxy.WaitForExit()
            Assert.StartsWith("An Internet connection is not available", PressUpdate().Single())
            Assert.Equal(stored, File.ReadAllText(Path.Combine(dir, "MxCalcSECurrency.xml")))
        Finally
            WebRequest.DefaultWebProxy = before
            If Not proxy.HasExited Then proxy.Kill()
        End Try
    End Sub
End Class
