' Runs a three-currency converter form with a base currency and two others, each shown as a column
' across three rows of amount boxes. An amount typed in one column is converted into the other
' two, and each column is totalled underneath. Conversion ratios come from per-currency factors
' read through clsXML; Update_Click downloads fresh quotes as CSV text, parses one value per code,
' writes the values back and then re-reads the factors. The chosen codes, the nine amounts and the
' update time are restored on load and saved on closing. A keypad and a two-page menu of
' PictureButtons are cut out of skin bitmaps and placed by device size and orientation, and the
' menu entries hand control to other screens.
Imports System.IO
Imports System.text
Imports System


Partial Public Class Webmoney

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Created in code by Create_Menu, not by the designer. It holds the 23 menu buttons, and while
    ''' it is visible the keypad's command and digit keys are ignored.
    ''' </summary>
    Friend WithEvents Panel_Menu As System.Windows.Forms.Panel
    ''' <summary>
    ''' Last quote request address built by GetcurrencyLatest.
    ''' </summary>
    Private CurrURL As String
    Private ht As Hashtable
    ''' <summary>
    ''' Records which currency button opened lstcurrency: 1 for the base, 2 and 3 for the others.
    ''' The click handlers and lstcurrency_SelectedIndexChanged compare it as a number.
    ''' </summary>
    Public btninx As String
    ''' <summary>
    ''' Expression parser that return_value uses to turn stored rate text into a number.
    ''' </summary>
    Private MyParser As New clsExpressionParser
    Public inputtext As Double
    ''' <summary>
    ''' Form-level counter shared by GetcurrencyLatest, RateParser, Create_Keypad and Menu_Click,
    ''' each of which resets it before looping. A method that loops on it must not call another
    ''' method that also does.
    ''' </summary>
    Private i As Integer = 0
    Public FromFactor As Double
    Public ToFactor1 As Double
    Public ToFactor2 As Double
    ''' <summary>
    ''' Ratios set by Calculate_Conversions: how many units of the first and the second other column
    ''' one unit of the source column is worth.
    ''' </summary>
    Public Converted1 As Double
    Public Converted2 As Double
    Private sym, rate, vf1, vf2, vf3, vf4 As String
    Public bolSucess As Boolean = False
    Dim ds As DataSet
    ''' <summary>
    ''' Marks which column (base, first, second) owns the focused amount box, as set by Find_Focus,
    ''' Find_Focus2 or Find_Focus3. Only the handler for that column converts, so writes into the
    ''' other columns do not convert back.
    ''' </summary>
    Private got_Focus_Col1 As Boolean
    Private got_Focus_Col2 As Boolean
    Private got_Focus_Col3 As Boolean
    ''' <summary>
    ''' Set at the end of Initialize_Form. Until then Webmoney_Resize does nothing, because the
    ''' keypad it moves does not exist yet.
    ''' </summary>
    Private bool_Initialize As Boolean
    ''' <summary>
    ''' Stored factors of the base, first and second currency at indices 0, 1 and 2. Every ratio is
    ''' a quotient of two of them, so only their relative size matters.
    ''' </summary>
    Private Factor(3) As Double
    ''' <summary>
    ''' Source column for Calculate_Conversions, set by whichever amount handler is converting.
    ''' </summary>
    Private from_Fact As frm_Factor
    ''' <summary>
    ''' Currency chosen in ComboBox4; symbolvalue uses it to show the rate boxes relative to that
    ''' currency.
    ''' </summary>
    Private combo_Fact As frm_Factor
    Private btn_Keypad() As PictureButton
    Private Menubtn() As PictureButton
    ''' <summary>
    ''' Current button size. Copy reads these two fields as its crop size, so each layout step sets
    ''' them before cutting images.
    ''' </summary>
    Private int_width As Integer
    Private int_height As Integer
    ''' <summary>
    ''' Becomes True once Load_buttons has given the menu buttons their images and places, so that
    ''' work happens only on the first menu press.
    ''' </summary>
    Private bool_Menu As Boolean
    ''' <summary>
    ''' Raised while a currency button preselects its code in lstcurrency, so the selection handler
    ''' ignores that change.
    ''' </summary>
    Private bool_lstSelectedChanged As Boolean
    Private curr_symbol As String
    ''' <summary>
    ''' Set by menu entries that close this form to open another screen. Webmoney_Closing closes
    ''' obj_main1 only when this flag is still False.
    ''' </summary>
    Private bool_Close As Boolean
    ''' <summary>
    ''' Read once when the form is created. Amounts are stored with "." and converted to and from
    ''' this separator whenever they are shown, parsed or saved.
    ''' </summary>
    dim numberFormatInfo as Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
   dim decimalSeparator as string = numberformatinfo.NumberDecimalSeparator
    ''' <summary>
    ''' Folder part of the executing assembly's code base.
    ''' </summary>
    Private Function GetAppPath() As String
        Return System.IO.Path.GetDirectoryName( _
          System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase)
    End Function
    ''' <summary>
    ''' Builds one request for all 133 codes, CURRARR(0) to CURRARR(132), each followed by "=X" and
    ''' a comma, and returns the raw reply text from RequestWebData. For codes ABC and DEF the list
    ''' part would read ABC=X,DEF=X, with the trailing comma kept. CURRListTemp starts as Nothing,
    ''' which concatenates as empty text.
    ''' </summary>
    Public Function GetcurrencyLatest() As String
        Dim CURRListTemp As String
        i = 0
        Do
            CURRListTemp += CURRARR(i) & "=X,"
            i += 1
        Loop While i <= 132

        CurrURL = "http://finance.yahoo.com/d/quotes.csv?f=sl1d1t1c1ohgv&e=.csv&s=" & CURRListTemp
        Return RequestWebData(CurrURL)
    End Function

    ''' <summary>
    ''' Finds each code in the reply and takes the text between the first and second commas after it
    ''' as that code's rate. For example, if the text from code ABC onward reads ABC=X,1.25,2.0,
    ''' then IntEnd is the first comma, pgval is the second and scurr becomes 1.25. That value is
    ''' parsed with en-US rules and written under ABC.
    ''' </summary>
    Private Sub RateParser(ByVal RatetableWeb As String)

        Dim intStart As Integer
        Dim d1 As Double
        Dim IntEnd As Integer
        Dim scurr As String
        Dim Str_Connect As String
        Dim pgval As Integer
        ' The panel is shown and refreshed before the loop because the loop runs inside the click
        ' handler, and Refresh forces it to paint straight away.
        pnl_web.Visible = True
        pnl_web.BringToFront()
        pnl_web.Refresh()
        ProgressBar1.Maximum = 133
        ProgressBar1.Value = 0
        i = 0
        Do
            ' InStr is 1-based and returns 0 when the code is absent. A start of 0 in the next
            ' InStr raises an exception, which ends the loop and reaches Update_Click's handler.
            intStart = InStr(1, RatetableWeb, CURRARR(i)) ' Finding the entry of the CURRENCY NAME in data stream returned
            IntEnd = InStr(intStart, RatetableWeb, ",") ' finding ',' 
            pgval = InStr(IntEnd + 1, RatetableWeb, ",") ' After finding the symbol , finding the next comma for the value
            scurr = Mid(RatetableWeb, IntEnd + 1, pgval - IntEnd - 1) ' Assigning the value in between the commas
            ' The Then branch is empty: quotes of "N/A" or "0.00" leave the previously stored rate
            ' alone. The progress bar also does not advance for them, so it can stop short of 133.
            If scurr = "N/A" Or scurr = "0.00" Then
            Else
                d1 = Double.Parse(scurr, New System.Globalization.CultureInfo("en-US"))
                ' Stored in en-US form so that return_value can later swap "." for the local
                ' separator before parsing.
                clsXML.Write_XML("\MxCalcSECurrency.xml", "Currency", (CURRARR(i)), d1.ToString(New System.Globalization.CultureInfo("en-US")))
                ProgressBar1.Value += 1
                ' On each code that is stored, every sixth index restarts the trailing dots, so
                ' the label cycles through zero to five dots as a moving indicator. Str_Connect
                ' starts as Nothing, which concatenates as empty text.
                If i Mod 6 = 0 Then
                    Str_Connect = ""
                Else
                    Str_Connect += "."
                End If

                Label1.Text = "Updating Currency Values" & Str_Connect
                Label1.Refresh()

            End If
            i += 1
        Loop Until i = 133
        pnl_web.Visible = False


    End Sub
    ''' <summary>
    ''' Downloads the whole response body as text. On any exception it shows the message and returns
    ''' Nothing, which GetcurrencyLatest passes on unchanged.
    ''' </summary>
    Public Function RequestWebData(ByVal pstrURL As String) As String
        Try
            Dim objRequest As System.Net.WebRequest = System.Net.WebRequest.Create(pstrURL)
            Dim objResponse As System.Net.WebResponse = objRequest.GetResponse()
            Dim objReader As New System.IO.StreamReader(objResponse.GetResponseStream())
            Dim strReturn As String = objReader.ReadToEnd()
            objReader.Close()
            objResponse.Close()
            Return strReturn
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' The order matters. Rates are rewritten first, then the update time is stored, then the boxes
    ''' are cleared and Factor re-read so later conversions use the new rates. An exception, such
    ''' as from a failed download or a reply without one of the codes, hides the progress panel
    ''' and is reported, leaving whatever was written so far.
    ''' </summary>
    Private Sub Update_Click()
        Try
            ' Without a connection the method stops before touching the stored rates or the
            ' display.
            If cDetectInternet.DetectInternet = False Then
                MsgBox("An Internet connection is not available.Please synchronize your device or make sure an Internet connection is available")
                Exit Sub
            End If
            lbl_Connection.Visible = False
            RateParser(GetcurrencyLatest())
            ' Now() is stored into updt_time as text in the current culture, and the next line
            ' strips null characters. The write below parses that text back with the current
            ' culture and stores it in en-US form, which is the form Load_Data_Currency expects.
            updt_time = Now()
            updt_time = updt_time.Replace(vbNullChar, "")
            If updt_time <> "N/A" Then
                clsXML.Write_XML("\MxCalcData.xml", "CURRENCY", "updatetime", DateTime.Parse(updt_time).ToString(New System.Globalization.CultureInfo("en-US")))
            Else
                clsXML.Write_XML("\MxCalcData.xml", "CURRENCY", "updatetime", "N/A")
            End If

            lbldate.Text = updt_time
            ' Clearing the amounts first means no row keeps figures converted at the old rates.
            Clear_Click()
            Factor(0) = Get_Factor(btnbase.Text)
            Factor(1) = Get_Factor(btncurr1.Text)
            Factor(2) = Get_Factor(btncurr2.Text)
            ' Selecting the base entry makes the rate boxes use the base as their reference again.
            ComboBox4.SelectedItem = ComboBox4.Items(0)
            MsgBox("Currency updated")
            TextBox1.Focus()

        Catch ex As Exception
            pnl_web.Visible = False
            MsgBox("Currency not updated")
        End Try

    End Sub
    ''' <summary>
    ''' Fills lstcurrency with the 133 display names CURRARRAY(0) to CURRARRAY(132) after
    ''' INICurrency and INICURR run. The currency buttons select list items by their index in
    ''' CURRARR, so item n here must describe code CURRARR(n).
    ''' </summary>
    Public Sub initializeAvailableCurrencies()
        INICurrency()
        INICURR()
        For i As Integer = 0 To 132
            lstcurrency.Items.Add(CURRARRAY(i))
        Next
        lstcurrency.SelectedItem = lstcurrency.Items(0)
        lstcurrency.Refresh()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Restores the three chosen codes, the update time and the nine amounts. The update time is
    ''' stored in en-US form and shown in the current culture, while "N/A" is kept as it is. The
    ''' amounts are one comma-separated list in the order TextBox1, 2, 3, 6, 5, 4, 9, 8, 7: rows
    ''' one, two and three, each as base, first, second. A list with fewer than nine parts raises an
    ''' index exception.
    ''' </summary>
    Private Sub Load_Data_Currency()
        btnbase.Text = clsXML.Read_XML("\MxCalcData.xml", "CURRENCY", "currname")
        btncurr1.Text = clsXML.Read_XML("\MxCalcData.xml", "CURRENCY", "currname1")
        btncurr2.Text = clsXML.Read_XML("\MxCalcData.xml", "CURRENCY", "currname2")
        If clsXML.Read_XML("\MxCalcData.xml", "CURRENCY", "updatetime").Trim() <> "N/A" Then
            updt_time = (DateTime.Parse(clsXML.Read_XML("\MxCalcData.xml", "CURRENCY", "updatetime"), New System.Globalization.CultureInfo("en-US"))).ToString(New System.Globalization.CultureInfo(Globalization.CultureInfo.CurrentCulture.Name))
        Else
            updt_time = clsXML.Read_XML("\MxCalcData.xml", "CURRENCY", "updatetime")
        End If
        updt_time = updt_time.Replace(vbNullChar, "")
        Dim valstr() As String = clsXML.Read_XML("\MxCalcData.xml", "CURRENCY", "currval").Split(",")
        ' Each assignment raises that box's TextChanged handler, which recomputes its column
        ' total. The textsum calls at the end bring all three totals up to date once every box is
        ' filled.
        TextBox1.Text = valstr(0).Replace(".", decimalSeparator)
        TextBox2.Text = valstr(1).Replace(".", decimalSeparator)
        TextBox3.Text = valstr(2).Replace(".", decimalSeparator)
        TextBox6.Text = valstr(3).Replace(".", decimalSeparator)
        TextBox5.Text = valstr(4).Replace(".", decimalSeparator)
        TextBox4.Text = valstr(5).Replace(".", decimalSeparator)
        TextBox9.Text = valstr(6).Replace(".", decimalSeparator)
        TextBox8.Text = valstr(7).Replace(".", decimalSeparator)
        TextBox7.Text = valstr(8).Replace(".", decimalSeparator)
        textsum1()
        textsum2()
        textsum3()
    End Sub
    ''' <summary>
    ''' Mirror of Load_Data_Currency, using the same keys and the same nine-box order. Amounts are
    ''' written with "." in place of the local separator, which also keeps a comma-decimal culture
    ''' from clashing with the commas that join the list. Unless it is "N/A", the update time must
    ''' parse in the current culture.
    ''' </summary>
    Private Sub Save_Data_Currency()


        clsXML.Write_XML("\MxCalcData.xml", "CURRENCY", "currname", btnbase.Text)
        clsXML.Write_XML("\MxCalcData.xml", "CURRENCY", "currname1", btncurr1.Text)
        clsXML.Write_XML("\MxCalcData.xml", "CURRENCY", "currname2", btncurr2.Text)
        If updt_time <> "N/A" Then
            clsXML.Write_XML("\MxCalcData.xml", "CURRENCY", "updatetime", DateTime.Parse(updt_time).ToString(New System.Globalization.CultureInfo("en-US")))
        Else
            clsXML.Write_XML("\MxCalcData.xml", "CURRENCY", "updatetime", "N/A")
        End If

        Dim valstr() As String = {TextBox1.Text.Replace(decimalSeparator,"."), TextBox2.Text.Replace(decimalSeparator,"."), TextBox3.Text.Replace(decimalSeparator,"."), TextBox6.Text.Replace(decimalSeparator,"."), _
       TextBox5.Text.Replace(decimalSeparator,"."), TextBox4.Text.Replace(decimalSeparator,"."), TextBox9.Text.Replace(decimalSeparator,"."), _
       TextBox8.Text.Replace(decimalSeparator,"."), TextBox7.Text.Replace(decimalSeparator,".")}
        clsXML.Write_XML("\MxCalcData.xml", "CURRENCY", "currval", valstr(0) & "," & valstr(1) & "," & valstr(2) & "," & valstr(3) & "," & valstr(4) & "," & valstr(5) & "," & valstr(6) & "," & valstr(7) & "," & valstr(8))

    End Sub

    ''' <summary>
    ''' Order matters here. The list and stored data come first, and Factor is read before ComboBox4
    ''' gets its items. Selecting item 0 then raises ComboBox4_SelectedIndexChanged, which makes the
    ''' base the reference and fills the rate boxes. Initialize_Form then builds the keypad and
    ''' menu. Any exception ends the sequence silently and leaves the later steps undone.
    ''' </summary>
    Private Sub frmcurr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            initializeAvailableCurrencies()
            Load_Data_Currency()
            Label2.Text = btncurr1.Text
            Label3.Text = btncurr2.Text
            pnl_web.Visible = False
            ' The rate boxes show each currency's stored factor rounded to 3 places; the factors
            ' themselves are the stored rates.
            txtcurr1.Text = Math.Round(Get_Factor(Label2.Text), 3)
            txtcurr2.Text = Math.Round(Get_Factor(Label3.Text), 3)
            Factor(0) = Get_Factor(btnbase.Text)
            Factor(1) = Get_Factor(Label2.Text)
            Factor(2) = Get_Factor(Label3.Text)
            from_Fact = frm_Factor.combo1
            ' ComboBox4 items 0, 1 and 2 stand for the base, first and second currency.
            ' lstcurrency_SelectedIndexChanged replaces them in place by index.
            ComboBox4.Items.Insert(0, btnbase.Text)
            ComboBox4.Items.Insert(1, btncurr1.Text)
            ComboBox4.Items.Insert(2, btncurr2.Text)
            ComboBox4.SelectedItem = ComboBox4.Items(0)
            lbldate.Text = updt_time
            Initialize_Form()
            TextBox1.Focus()
            TextBox1.Select(TextBox1.Text.Length, 0)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the keypad and menu, colours the form by skin, then picks a layout from the exact
    ''' form size. A form 240 wide by 294 high, or 320 by 214, gives device type 1 in a normal
    ''' window. A form 240 by 240, 214 wide by 240 high, or 240 wide by 214 high gives type 2,
    ''' maximized. Any other size sets no type and keeps the positions Create_Keypad gave.
    ''' </summary>
    Public Sub Initialize_Form()
        Create_Keypad()
        Create_Menu()
        If Curr_Skin = 0 Then
            apply_style(Color.FromArgb(82, 118, 135))
        Elseif Curr_Skin = 1 Then
            apply_style(Color.FromArgb(128, 128, 128))
        End If
        If (Me.Height = 294 And Me.Width = 240) Or (Me.Height = 214 And Me.Width = 320) Then
            Me.WindowState = FormWindowState.Normal
            Device_Type = 1
            Load_Images()
        Elseif (Me.Height = 240 And Me.Width = 240) Or _
           (Me.Height = 240 And Me.Width = 214) Or _
          (Me.Height = 214 And Me.Width = 240) Then

            Me.WindowState = FormWindowState.Maximized
            Device_Type = 2
            Load_Images()
        End If

            ' Set last so Webmoney_Resize only moves buttons that already exist.
            bool_Initialize = True
    End Sub
    ''' <summary>
    ''' Records the screen orientation in bool_Ptrt, True for portrait and False for landscape, and
    ''' repositions the keypad. A square screen leaves bool_Ptrt as it was.
    ''' </summary>
    Public Sub Load_Images()
        Try
            If Screen.PrimaryScreen.Bounds.Width > (Screen.PrimaryScreen.Bounds.Height) Then
                bool_Ptrt = False
                Set_Location_Solver_NumericPad()
            Else
                If Screen.PrimaryScreen.Bounds.Width < (Screen.PrimaryScreen.Bounds.Height) Then
                    bool_Ptrt = True
                    Set_Location_Solver_NumericPad()
                Else
                    Set_Location_Solver_NumericPad()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Device type 1, portrait: the four command keys go in a row at y 190 with x 3, 56, 109 and
    ''' 162. The twelve number keys follow in rows of six from y 218, because x runs 3, 42, 81, 120,
    ''' 159, 198 and the next step, 237, passes 234 and wraps. Landscape moves the number keys to
    ''' the right: starting at x 242, the step to 281 fits but 320 passes 282, so they stand two per
    ''' row in six rows from y 21 to 156.
    ''' </summary>
    Private Sub Set_Location_Solver_NumericPad()
        Dim X As Integer
        Dim Y As Integer
        Dim col_loop As Integer
        Select Case Device_Type
            Case 1
                If bool_Ptrt Then
                    X = 3
                    Y = 190
                    For col_loop = 0 To 3
                        btn_Keypad(col_loop).Top = Y
                        btn_Keypad(col_loop).Left = X
                        X = X + 53
                    Next
                    X = 3
                    Y = 218
                    For col_loop = 4 To 15
                        If X > 234 Then
                            X = 3
                            Y = Y + 27
                        End If
                        btn_Keypad(col_loop).Top = Y
                        btn_Keypad(col_loop).Left = X
                        X = X + (39)
                    Next
                Else
                    X = 3
                    Y = 186
                    For col_loop = 0 To 3
                        btn_Keypad(col_loop).Top = Y
                        btn_Keypad(col_loop).Left = X
                        X = X + 53
                    Next
                    X = 242
                    Y = 21
                    For col_loop = 4 To 15
                        If X > 282 Then
                            X = 242
                            Y = Y + 27
                        End If
                        btn_Keypad(col_loop).Top = Y
                        btn_Keypad(col_loop).Left = X
                        X = X + (39)
                    Next
                End If
            ' Type 2 squeezes ComboBox4, both rate boxes and their labels into one line at y 138.
            ' It puts three command keys and the menu key in a row at y 159 and lays out the
            ' number keys six per row from y 186.
            Case 2
                Me.ComboBox4.Top = 138
                Me.ComboBox4.Left = 4
                Me.ComboBox4.Width = 46
                Me.txtcurr1.Top = 138
                Me.txtcurr1.Left = 51
                Me.txtcurr1.Width = 60
                Me.txtcurr1.Height = 20
                Me.Label2.Top = 140
                Me.Label2.Left = 113
                Me.Label2.Width = 32
                Me.txtcurr2.Top = 138
                Me.txtcurr2.Left = 145
                Me.txtcurr2.Width = 60
                Me.txtcurr2.Height = 20
                Me.Label3.Top = 140
                Me.Label3.Left = 207
                Me.Label3.Width = 32
                X = 3
                Y = 159

                For col_loop = 0 To 2
                    btn_Keypad(col_loop).Top = Y
                    btn_Keypad(col_loop).Left = X
                    X = X + 53
                Next

                Y = 159
                X = 163
                btn_Keypad(3).Top = Y
                btn_Keypad(3).Left = X
                X = 3
                Y = 186
                For col_loop = 4 To 15

                    If X > 234 Then
                        X = 3
                        Y = Y + 27
                    End If

                    btn_Keypad(col_loop).Top = Y
                    btn_Keypad(col_loop).Left = X
                    X = X + (39)

                Next

        End Select

    End Sub
    Public Sub apply_style(ByVal color1 As Color)
        Me.BackColor = color1
    End Sub
    ''' <summary>
    ''' Creates sixteen PictureButtons whose Text doubles as their command. btn_0 to btn_2 are
    ''' update, clear and delete, btn_Menu sits at index 3, and keys 4 to 15 carry 1 to 9, 0, the
    ''' decimal separator and +/-. Each face and pressed image is cut from a skin bitmap with Copy
    ''' at int_width by int_height, so that size is set before each group.
    ''' </summary>
    Public Sub Create_Keypad()
        Dim img_Btn As Bitmap
        Dim img_Btn_pressed As Bitmap
        Dim positionarr_y, positionarr_x As Integer
        Dim Y, X As Integer
        If Curr_Skin = 0 Then
            img_Btn = New Bitmap(AppPath() & "/Function.gif")
            img_Btn_pressed = New Bitmap(AppPath() & "/FunctionPressed.gif")
        Else
            img_Btn = New Bitmap(AppPath() & "/Function1.gif")
            img_Btn_pressed = New Bitmap(AppPath() & "/FunctionPressed1.gif")
        End If

        ReDim btn_Keypad(15)
        ' The loop variable here is the form-level counter i, not a local.
        For i = 0 To 15
            btn_Keypad(i) = New PictureButton
            Me.Controls.Add(btn_Keypad(i))
            AddHandler btn_Keypad(i).Click, AddressOf KeyPad_Click

        Next
        int_height = 26
        int_width = 52
        X = 161 'workout column no
        Y = 82 'Row no
        positionarr_x = 3
        positionarr_y = 190

        ' Source tiles and screen positions move differently here. On screen the keys step right
        ' by 53 from x 3. In the bitmap X goes from 161 to 214, which passes 200, so each
        ' following tile is taken from x 161 one row lower. Keys 0, 1 and 2 therefore come from
        ' (161, 82), (161, 109) and (161, 136).
        For i = 0 To 2

            If X > 200 Then
                X = 161
                Y = Y + 27
            End If
            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = "btn_" & i
            btn_Keypad(i).Bounds = New Rectangle(positionarr_x, positionarr_y, int_width, int_height)
            btn_Keypad(i).ForeColor = Color.Black
            btn_Keypad(i).BackgroundImage = Copy(img_Btn, X, Y)
            btn_Keypad(i).PressedImage = Copy(img_Btn_pressed, X, Y)
            positionarr_x = positionarr_x + 53
            X = X + 53
        Next

        int_height = 26
        int_width = 38
        X = 2 'workout column no
        Y = 511 'Row no
        positionarr_x = 3
        positionarr_y = 218
        ' 21 is the distance betweewn two rows
        For i = 4 To 15

            ' In the bitmap the tiles run x 2, 41 and so on up to 197, then wrap at 236, six per
            ' row from y 511. On screen the same wrap starts a new row below y 218. Text i - 3
            ' labels keys 4 to 12 as 1 to 9, and keys 13, 14 and 15 are relabelled below.
            If X > 200 Then
                X = 2
                Y = Y + 27
                positionarr_x = 3
                positionarr_y += 21
            End If
            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = i - 3
            btn_Keypad(i).Bounds = New Rectangle(positionarr_x, positionarr_y, int_width, int_height)
            btn_Keypad(i).ForeColor = Color.Black
            btn_Keypad(i).BackgroundImage = Copy(img_Btn, X, Y)
            btn_Keypad(i).PressedImage = Copy(img_Btn_pressed, X, Y)
            X = X + (39)
            positionarr_x = positionarr_x + 39
        Next
        If Curr_Skin = 0 Then
            img_Btn = New Bitmap(AppPath() & "/MxCalc_Potrait.gif")
            img_Btn_pressed = New Bitmap(AppPath() & "/MxCalc_PotraitPressed.gif")
        Else
            img_Btn = New Bitmap(AppPath() & "/MxCalc_Potrait1.gif")
            img_Btn_pressed = New Bitmap(AppPath() & "/MxCalc_PotraitPressed1.gif")
        End If
        ' The menu key is wider (73) and is cut from the portrait image at (164, 43).
        int_height = 26
        int_width = 73
        X = 164
        Y = 43
        positionarr_x = 163
        btn_Keypad(3).Visible = True
        btn_Keypad(3).Text = "btn_Menu"
        btn_Keypad(3).Bounds = New Rectangle(positionarr_x, 190, int_width, int_height)
        btn_Keypad(3).ForeColor = Color.Black
        btn_Keypad(3).BackgroundImage = Copy(img_Btn, X, Y)
        btn_Keypad(3).PressedImage = Copy(img_Btn_pressed, X, Y)

        btn_Keypad(13).Text = "0"  'zero
        ' Uses the culture's separator so that KeyPad_Click's Case list and Key_BoardClick
        ' recognise this key.
        btn_Keypad(14).Text = decimalSeparator 'point
        btn_Keypad(15).Text = "+/-"


    End Sub

    ''' <summary>
    ''' Acts as backspace for the focused amount box. It removes the character before the caret, or
    ''' the one after it when the caret is at the start. When text is selected, the character before
    ''' SelectionStart goes rather than the selection. Rate and total boxes are excluded, and only
    ''' the form's top-level controls are searched.
    ''' </summary>
    Public Sub Delete()
        If txtcurr1.Focused Or txtcurr2.Focused Or TextBox10.Focused Or TextBox11.Focused Or TextBox12.Focused Then
            Exit Sub
        End If
        Dim eachControl As Control
        For Each eachControl In Me.Controls
            If TypeOf (eachControl) Is TextBox And eachControl.Focused Then
                Dim txtbox As TextBox
                txtbox = eachControl
                If (txtbox.SelectionStart > 0) Then
                    txtbox.[Select](txtbox.SelectionStart - 1, 1)
                    txtbox.SelectedText = ""
                Else
                    If (txtbox.Text.Length > 0) Then
                        txtbox.[Select](txtbox.SelectionStart, 1)
                        txtbox.SelectedText = ""
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Crops an int_width by int_height area at (Top_X, Top_Y) of srcBitmap into a new bitmap of
    ''' that size. Any failure returns Nothing.
    ''' </summary>
    Public Function Copy(ByVal srcBitmap As Bitmap, ByVal Top_X As Integer, ByVal Top_Y As Integer) As Bitmap     'To create smaller part of Picture image
        Try
            Dim RCopy As New Rectangle(Top_X, Top_Y, int_width, int_height)

            Dim destBitmap As Bitmap = New Bitmap(int_width, int_height)
            Dim g As Graphics = Graphics.FromImage(destBitmap)
            g.DrawImage(srcBitmap, 0, 0, RCopy, GraphicsUnit.Pixel)
            g.Dispose()
            Return destBitmap
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Dispatches on the pressed button's Text. The menu key loads the menu images on first use,
    ''' places the panel and shows it. While the panel is visible, the update, clear, delete and
    ''' digit keys are ignored. Exceptions from any branch are discarded.
    ''' </summary>
    Private Sub KeyPad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            sound_play()
            Dim myPictureButton As PictureButton = CType(sender, PictureButton)
            Select Case myPictureButton.Text

                Case "btn_Menu"
                    If Not bool_Menu Then
                        Load_buttons()

                    End If
                    Set_Location_Menu()
                    Me.Panel_Menu.Visible = True

                Case "btn_0"
                    If Not Panel_Menu.Visible Then
                        Update_Click()
                        ' Called directly so the rate boxes follow the new factors even when
                        ' Update_Click's selection of item 0 changed nothing.
                        ComboBox4_SelectedIndexChanged(sender, e)
                    End If
                Case "btn_1"
                    If Not Panel_Menu.Visible Then
                        Clear_Click()
                    End If
                Case "btn_2"
                    If Not Panel_Menu.Visible Then

                        Delete()
                    End If
                ' decimalSeparator is a runtime value, so this Case list matches the current
                ' culture's separator key.
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", decimalSeparator, "+/-"
                    If Me.Panel_Menu.Visible Then
                        Exit Sub
                    End If
                    Key_BoardClick(myPictureButton.Text)
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Types into the focused amount box. Digits replace the selection at the caret. The separator
    ''' is added only if none is present, and an empty box gets "0" first, giving for example "0.".
    ''' The +/- key toggles a leading minus and moves the caret to the end, so "12" becomes "-12"
    ''' and back. Rate and total boxes never receive input.
    ''' </summary>
    Public Sub Key_BoardClick(ByVal btn_text As String)

        If TextBox10.Focused Or TextBox11.Focused Or TextBox12.Focused Or txtcurr1.Focused Or txtcurr2.Focused Then
            Exit Sub
        End If
        Dim eachControl As Control
        For Each eachControl In Me.Controls
            If TypeOf (eachControl) Is TextBox And eachControl.Focused Then
                Dim txtbox As TextBox
                txtbox = eachControl
                If btn_text = decimalSeparator Then
                    If InStr(txtbox.Text, decimalSeparator) <= 0 Then
                        If txtbox.Text.Length = 0 Then
                            txtbox.SelectedText = "0" & btn_text
                        Else
                            txtbox.SelectedText = btn_text
                        End If
                    End If
                ElseIf btn_text = "+/-" Then
                    If txtbox.Text <> "" Then
                        ' Any "-" in the text counts as negative, and then the first character is
                        ' dropped, so the sign is expected to lead.
                        If InStr(txtbox.Text, "-") <> 0 Then
                            txtbox.Text = txtbox.Text.Substring(1)
                            txtbox.Select(txtbox.Text.Length, 0)
                        Else

                            txtbox.Text = "-" & txtbox.Text
                            txtbox.Select(txtbox.Text.Length, 0)
                        End If
                    End If
                Else
                    txtbox.SelectedText = btn_text
                End If
            End If
        Next
    End Sub
    
    ''' <summary>
    ''' Toggles lstcurrency for the base button. A second press by the same button hides the list. A
    ''' press while the list is hidden, or after another button opened it, shows the list with the
    ''' current code preselected. The guard flag keeps that preselection from being handled as a
    ''' user choice. The button text must be a code in CURRARR, because IndexOf returns -1
    ''' otherwise.
    ''' </summary>
    Private Sub btnbase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbase.Click
        sound_play()
        If btninx <> 1 Or lstcurrency.Visible = False Then
            btninx = 1
            lstcurrency.Visible = True
            lstcurrency.Left = 0
            bool_lstSelectedChanged = True
            lstcurrency.SelectedItem = lstcurrency.Items(Array.IndexOf(CURRARR, btnbase.Text, 0, CURRARR.GetUpperBound(0) + 1))
            bool_lstSelectedChanged = False
        Else
            lstcurrency.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Same toggle as btnbase_Click, for the first other currency and tagged 2.
    ''' </summary>
    Private Sub btncurr1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncurr1.Click
        sound_play()
        If btninx <> 2 Or lstcurrency.Visible = False Then
            btninx = 2
            lstcurrency.Visible = True
            lstcurrency.Left = 0
            bool_lstSelectedChanged = True
            lstcurrency.SelectedItem = lstcurrency.Items(Array.IndexOf(CURRARR, btncurr1.Text, 0, CURRARR.GetUpperBound(0) + 1))
            bool_lstSelectedChanged = False
        Else
            lstcurrency.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Same toggle for the second other currency, tagged 3.
    ''' </summary>
    Private Sub btncurr2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncurr2.Click
        sound_play()
        If btninx <> 3 Or lstcurrency.Visible = False Then
            btninx = 3
            lstcurrency.Visible = True
            lstcurrency.Left = 0
            bool_lstSelectedChanged = True
            lstcurrency.SelectedItem = lstcurrency.Items(Array.IndexOf(CURRARR, btncurr2.Text, 0, CURRARR.GetUpperBound(0) + 1))
            bool_lstSelectedChanged = False
        Else
            lstcurrency.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Applies a chosen currency to the column recorded in btninx. The code is the three characters
    ''' after "(": for an item such as Name (ABC), InStr gives the 1-based position of "(", which as
    ''' a 0-based Substring start points at A. ComboBox4's entry at the same index is swapped by
    ''' inserting the new code and removing the old one it pushed down. Factor for that column is
    ''' then re-read.
    ''' </summary>
    Private Sub lstcurrency_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstcurrency.SelectedIndexChanged
        If bool_lstSelectedChanged Then Exit Sub
        If btninx = 1 Then
            btnbase.Text = lstcurrency.Text.Substring(InStr(lstcurrency.Text, "("), 3)
            ComboBox4.Items.Insert(0, btnbase.Text)
            ComboBox4.Items.RemoveAt(1)
            from_Fact = frm_Factor.combo1
            Factor(0) = Get_Factor(btnbase.Text)
            TextBox1.Focus()
            ' Each box in the changed column is focused before its handler is called, because the
            ' handler picks its source column from focus. This keeps the amounts in the changed
            ' currency and recomputes the other two columns of every row at the new factor.
            TextBox1_TextChanged(sender, e)
            TextBox6.Focus()
            TextBox6_TextChanged(sender, e)
            TextBox9.Focus()
            TextBox9_TextChanged(sender, e)
            ' Selecting the changed currency makes it the reference for the rate boxes.
            ComboBox4.SelectedItem = ComboBox4.Items(0)
        ElseIf btninx = 2 Then
            btncurr1.Text = lstcurrency.Text.Substring(InStr(lstcurrency.Text, "("), 3)
            ComboBox4.Items.Insert(1, btncurr1.Text)
            ComboBox4.Items.RemoveAt(2)
            from_Fact = frm_Factor.combo2
            Factor(1) = Get_Factor(btncurr1.Text)
            TextBox2.Focus()
            TextBox2_TextChanged(sender, e)
            TextBox5.Focus()
            TextBox5_TextChanged(sender, e)
            TextBox8.Focus()
            TextBox8_TextChanged(sender, e)
            ComboBox4.SelectedItem = ComboBox4.Items(1)
        ElseIf btninx = 3 Then

            btncurr2.Text = lstcurrency.Text.Substring(InStr(lstcurrency.Text, "("), 3)
            ComboBox4.Items.Insert(2, btncurr2.Text)
            ComboBox4.Items.RemoveAt(3)
            from_Fact = frm_Factor.combo3
            Factor(2) = Get_Factor(btncurr2.Text)
            TextBox3.Focus()
            TextBox3_TextChanged(sender, e)
            TextBox4.Focus()
            TextBox4_TextChanged(sender, e)
            TextBox7.Focus()
            TextBox7_TextChanged(sender, e)
            ComboBox4.SelectedItem = ComboBox4.Items(2)
        End If


        lstcurrency.Visible = False

    End Sub
    ''' <summary>
    ''' Each cleared amount raises its handler, which rewrites the column total, so the totals are
    ''' cleared last to leave them empty.
    ''' </summary>
    Private Sub Clear_Click()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox12.Text = ""
        TextBox11.Text = ""
        TextBox10.Text = ""
    End Sub

    ''' <summary>
    ''' Shows in txtcurr1 and txtcurr2 the ratio of each other currency's factor to the selected
    ''' one's, rounded to 3 places. With factors 1, 0.8 and 110 and the first other currency
    ''' selected, the boxes read 1 / 0.8 = 1.25 and 110 / 0.8 = 137.5.
    ''' </summary>
    Public Sub symbolvalue()
        Try
            Select Case combo_Fact
                Case frm_Factor.combo1
                    txtcurr1.Text = Math.Round((Factor(1) / Factor(0)), 3)
                    txtcurr2.Text = Math.Round((Factor(2) / Factor(0)), 3)
                Case frm_Factor.combo2
                    txtcurr1.Text = Math.Round((Factor(0) / Factor(1)), 3)
                    txtcurr2.Text = Math.Round((Factor(2) / Factor(1)), 3)
                Case frm_Factor.combo3
                    txtcurr1.Text = Math.Round((Factor(0) / Factor(2)), 3)
                    txtcurr2.Text = Math.Round((Factor(1) / Factor(2)), 3)
            End Select
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Sets combo_Fact from the selected entry and shows the two other codes in Label2 and Label3,
    ''' in column order. Entries are compared by value, so if two columns hold the same code, the
    ''' earliest matching branch wins.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        sound_play()
        If ComboBox4.SelectedItem = ComboBox4.Items(0) Then
            combo_Fact = frm_Factor.combo1
            Label2.Text = ComboBox4.Items(1)
            Label3.Text = ComboBox4.Items(2)
            symbolvalue()
        ElseIf ComboBox4.SelectedItem = Me.ComboBox4.Items(1) Then
            combo_Fact = frm_Factor.combo2
            Label2.Text = ComboBox4.Items(0)
            Label3.Text = ComboBox4.Items(2)
            symbolvalue()
        ElseIf ComboBox4.SelectedItem = Me.ComboBox4.Items(2) Then
            combo_Fact = frm_Factor.combo3
            Label2.Text = ComboBox4.Items(0)
            Label3.Text = ComboBox4.Items(1)
            symbolvalue()

        End If
    End Sub

    ''' <summary>
    ''' Reads the stored rate for a code and evaluates it. A missing value or any parse error makes
    ''' it return 0, the default for Double.
    ''' </summary>
    Public Function Get_Factor(ByVal str As String) As Double
        Try
            Return return_value(clsXML.Read_XML("\MxCalcSECurrency.xml", "Currency", str), 1)
        Catch ex As Exception
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Stored rates use ".", so it is swapped for the local separator before ParseExpression. The
    ''' result must be a wDouble; otherwise DirectCast throws and Get_Factor returns 0.
    ''' </summary>
    Private Function return_value(ByVal val As String, ByVal angle As Integer) As Double
        MyParser.gObjectType = ""
        Dim ucParse As Object = MyParser.ParseExpression(val.Replace(".",decimalSeparator), Angle_Type)
        Dim et As wDouble = DirectCast(ucParse, wDouble)
        Return et.value
    End Function

    ''' <summary>
    ''' Empties row one when any of its boxes is empty, testing TextBox1, 2 and 3 in that order, so
    ''' a blank TextBox1 clears the other two. This keeps a deleted amount from leaving stale
    ''' conversions beside it.
    ''' </summary>
    Public Sub textclear()
        If TextBox1.Text = "" Then
            TextBox2.Text = ""
            TextBox3.Text = ""
        ElseIf TextBox2.Text = "" Then
            TextBox1.Text = ""
            TextBox3.Text = ""
        ElseIf TextBox3.Text = "" Then
            TextBox1.Text = ""
            TextBox2.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Same rule for row two, whose base, first and second boxes are TextBox6, 5 and 4.
    ''' </summary>
    Public Sub textclear2()
        If TextBox6.Text = "" Then
            TextBox5.Text = ""
            TextBox4.Text = ""
        ElseIf TextBox5.Text = "" Then
            TextBox6.Text = ""
            TextBox4.Text = ""
        ElseIf TextBox4.Text = "" Then
            TextBox6.Text = ""
            TextBox5.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Same rule for row three: TextBox9, 8 and 7.
    ''' </summary>
    Public Sub textclear3()
        If TextBox9.Text = "" Then
            TextBox8.Text = ""
            TextBox7.Text = ""
        ElseIf TextBox8.Text = "" Then
            TextBox9.Text = ""
            TextBox7.Text = ""
        ElseIf TextBox7.Text = "" Then
            TextBox9.Text = ""
            TextBox8.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Base column of row one. Find_Focus decides whether this box is the source, and only then is
    ''' the amount converted into TextBox2 and 3. Those writes re-enter their own handlers, but
    ''' focus is still on TextBox1, so those handlers only update their totals. With factors 1, 0.8
    ''' and 110, typing 50 gives 0.8 * 50 = 40 and 110 * 50 = 5500. If textsum1 fails on unreadable
    ''' text such as a lone "-", the catch skips the conversion for that keystroke.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        Try

            Find_Focus()
            textsum1()

            If got_Focus_Col1 Then

                If IsNumeric(TextBox1.Text) Then
                    from_Fact = frm_Factor.combo1
                    inputtext = CDbl(TextBox1.Text)
                    Calculate_Conversions()
                    TextBox2.Text = Math.Round((Converted1 * CDbl(TextBox1.Text)), 3)
                    TextBox3.Text = Math.Round((Converted2 * CDbl(TextBox1.Text)), 3)
                End If
                textclear()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' First-currency column of row one. It converts back into the base and second boxes using
    ''' ratios over Factor(1): with the same factors, 40 here gives 1 / 0.8 * 40 = 50 and 110 / 0.8
    ''' * 40 = 5500.
    ''' </summary>
    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

        Try
            Find_Focus()
            textsum2()
            If got_Focus_Col2 Then

                If IsNumeric(TextBox2.Text) Then
                    from_Fact = frm_Factor.combo2
                    inputtext = CDbl(TextBox2.Text)
                    Calculate_Conversions()
                    TextBox1.Text = Math.Round((Converted1 * CDbl(TextBox2.Text)), 3)
                    TextBox3.Text = Math.Round((Converted2 * CDbl(TextBox2.Text)), 3)
                End If
                textclear()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Second-currency column of row one, converting into TextBox1 and TextBox2 with ratios over
    ''' Factor(2).
    ''' </summary>
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

        Try
            Find_Focus()

            textsum3()
            If got_Focus_Col3 Then

                If IsNumeric(TextBox3.Text) Then
                    from_Fact = frm_Factor.combo3
                    inputtext = CDbl(TextBox3.Text)
                    Calculate_Conversions()
                    TextBox1.Text = Math.Round((Converted1 * CDbl(TextBox3.Text)), 3)
                    TextBox2.Text = Math.Round((Converted2 * CDbl(TextBox3.Text)), 3)

                End If
                textclear()
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Row two counterpart of TextBox1_TextChanged. It uses Find_Focus2 and writes TextBox5 and
    ''' TextBox4.
    ''' </summary>
    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

        Try
            Find_Focus2()
            textsum1()

            If got_Focus_Col1 Then

                If IsNumeric(TextBox6.Text) Then
                    from_Fact = frm_Factor.combo1
                    inputtext = CDbl(TextBox6.Text)
                    Calculate_Conversions()
                    TextBox5.Text = Math.Round((Converted1 * CDbl(TextBox6.Text)), 3)
                    TextBox4.Text = Math.Round((Converted2 * CDbl(TextBox6.Text)), 3)
                End If
                textclear2()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Row two counterpart of TextBox2_TextChanged, writing TextBox6 and TextBox4.
    ''' </summary>
    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

        Try
            Find_Focus2()
            textsum2()
            If got_Focus_Col2 Then

                If IsNumeric(TextBox5.Text) Then
                    from_Fact = frm_Factor.combo2
                    inputtext = CDbl(TextBox5.Text)
                    Calculate_Conversions()
                    TextBox6.Text = Math.Round((Converted1 * CDbl(TextBox5.Text)), 3)
                    TextBox4.Text = Math.Round((Converted2 * CDbl(TextBox5.Text)), 3)
                End If
                textclear2()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Row two counterpart of TextBox3_TextChanged, writing TextBox6 and TextBox5.
    ''' </summary>
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

        Try
            Find_Focus2()

            textsum3()
            If got_Focus_Col3 Then

                If IsNumeric(TextBox4.Text) Then
                    from_Fact = frm_Factor.combo3
                    inputtext = CDbl(TextBox4.Text)
                    Calculate_Conversions()
                    TextBox6.Text = Math.Round((Converted1 * CDbl(TextBox4.Text)), 3)
                    TextBox5.Text = Math.Round((Converted2 * CDbl(TextBox4.Text)), 3)

                End If
                textclear2()
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Row three base column. It uses Find_Focus3 and writes TextBox8 and TextBox7.
    ''' </summary>
    Private Sub TextBox9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

        Try
            Find_Focus3()
            textsum1()

            If got_Focus_Col1 Then

                If IsNumeric(TextBox9.Text) Then
                    from_Fact = frm_Factor.combo1
                    inputtext = CDbl(TextBox9.Text)
                    Calculate_Conversions()
                    TextBox8.Text = Math.Round((Converted1 * CDbl(TextBox9.Text)), 3)
                    TextBox7.Text = Math.Round((Converted2 * CDbl(TextBox9.Text)), 3)
                End If
                textclear3()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Row three first-currency column, writing TextBox9 and TextBox7.
    ''' </summary>
    Private Sub TextBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged

        Try
            Find_Focus3()
            textsum2()
            If got_Focus_Col2 Then

                If IsNumeric(TextBox8.Text) Then
                    from_Fact = frm_Factor.combo2
                    inputtext = CDbl(TextBox8.Text)
                    Calculate_Conversions()
                    TextBox9.Text = Math.Round((Converted1 * CDbl(TextBox8.Text)), 3)
                    TextBox7.Text = Math.Round((Converted2 * CDbl(TextBox8.Text)), 3)
                End If
                textclear3()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Row three second-currency column, writing TextBox9 and TextBox8.
    ''' </summary>
    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

        Try

            Find_Focus3()
            textsum3()
            If got_Focus_Col3 Then

                If IsNumeric(TextBox7.Text) Then
                    from_Fact = frm_Factor.combo3
                    inputtext = CDbl(TextBox7.Text)
                    Calculate_Conversions()
                    TextBox9.Text = Math.Round((Converted1 * CDbl(TextBox7.Text)), 3)
                    TextBox8.Text = Math.Round((Converted2 * CDbl(TextBox7.Text)), 3)
                End If
                textclear3()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns the source column in from_Fact into two ratios: each other column's factor over the
    ''' source's, in column order. With the base as source, for example, the ratios are
    ''' Factor(1)/Factor(0) and Factor(2)/Factor(0). A zero factor gives an infinite or NaN ratio
    ''' rather than an exception.
    ''' </summary>
    Public Sub Calculate_Conversions()

        Select Case from_Fact

            Case frm_Factor.combo1
                Converted1 = (Factor(1) / Factor(0))
                Converted2 = (Factor(2) / Factor(0))

            Case frm_Factor.combo2
                Converted1 = (Factor(0) / Factor(1))
                Converted2 = (Factor(2) / Factor(1))

            Case frm_Factor.combo3
                Converted1 = (Factor(0) / Factor(2))
                Converted2 = (Factor(1) / Factor(2))

        End Select

    End Sub
    ''' <summary>
    ''' Sets exactly one column flag from the focused box in row one. If none of TextBox1, 2 or 3
    ''' has focus, the flags keep their previous values.
    ''' </summary>
    Public Sub Find_Focus()
        If TextBox1.Focused Then
            got_Focus_Col1 = True
            got_Focus_Col2 = False
            got_Focus_Col3 = False
        ElseIf TextBox2.Focused Then
            got_Focus_Col1 = False
            got_Focus_Col2 = True
            got_Focus_Col3 = False
        ElseIf TextBox3.Focused Then
            got_Focus_Col1 = False
            got_Focus_Col2 = False
            got_Focus_Col3 = True
        End If
    End Sub
    ''' <summary>
    ''' Same as Find_Focus for row two: TextBox6, 5 and 4 map to the base, first and second flags.
    ''' </summary>
    Public Sub Find_Focus2()
        If TextBox6.Focused Then
            got_Focus_Col1 = True
            got_Focus_Col2 = False
            got_Focus_Col3 = False
        ElseIf TextBox5.Focused Then
            got_Focus_Col1 = False
            got_Focus_Col2 = True
            got_Focus_Col3 = False
        ElseIf TextBox4.Focused Then
            got_Focus_Col1 = False
            got_Focus_Col2 = False
            got_Focus_Col3 = True
        End If
    End Sub
    ''' <summary>
    ''' Same for row three: TextBox9, 8 and 7.
    ''' </summary>
    Public Sub Find_Focus3()
        If TextBox9.Focused Then
            got_Focus_Col1 = True
            got_Focus_Col2 = False
            got_Focus_Col3 = False
        ElseIf TextBox8.Focused Then
            got_Focus_Col1 = False
            got_Focus_Col2 = True
            got_Focus_Col3 = False
        ElseIf TextBox7.Focused Then
            got_Focus_Col1 = False
            got_Focus_Col2 = False
            got_Focus_Col3 = True
        End If
    End Sub
    ''' <summary>
    ''' Totals the base column (TextBox1, 6, 9) into TextBox12, rounded to 3 places, counting blanks
    ''' as 0. Text that CDbl cannot read throws to the caller.
    ''' </summary>
    Public Sub textsum1()
        Dim tbval1 As Double
        Dim tbval2 As Double
        Dim tbval3 As Double
        If TextBox1.Text = "" Then
            tbval1 = 0
        Else
            tbval1 = CDbl(TextBox1.Text)

        End If

        If TextBox6.Text = "" Then
            tbval2 = 0
        Else
            tbval2 = CDbl(TextBox6.Text)

        End If

        If TextBox9.Text = "" Then
            tbval3 = 0
        Else
            tbval3 = CDbl(TextBox9.Text)

        End If

        TextBox12.Text = Math.Round(tbval1 + tbval2 + tbval3, 3)
    End Sub
    ''' <summary>
    ''' Totals the first column (TextBox2, 5, 8) into TextBox11 by the same rule.
    ''' </summary>
    Public Sub textsum2()
        Dim tbval1 As Double
        Dim tbval2 As Double
        Dim tbval3 As Double
        If TextBox2.Text = "" Then
            tbval1 = 0
        Else
            tbval1 = CDbl(TextBox2.Text)

        End If

        If TextBox5.Text = "" Then
            tbval2 = 0
        Else
            tbval2 = CDbl(TextBox5.Text)

        End If

        If TextBox8.Text = "" Then
            tbval3 = 0
        Else
            tbval3 = CDbl(TextBox8.Text)

        End If

        TextBox11.Text = Math.Round(tbval1 + tbval2 + tbval3, 3)

    End Sub
    ''' <summary>
    ''' Totals the second column (TextBox3, 4, 7) into TextBox10 by the same rule.
    ''' </summary>
    Public Sub textsum3()
        Dim tbval1 As Double
        Dim tbval2 As Double
        Dim tbval3 As Double
        If TextBox3.Text = "" Then
            tbval1 = 0
        Else
            tbval1 = CDbl(TextBox3.Text)

        End If

        If TextBox4.Text = "" Then
            tbval2 = 0
        Else
            tbval2 = CDbl(TextBox4.Text)

        End If

        If TextBox7.Text = "" Then
            tbval3 = 0
        Else
            tbval3 = CDbl(TextBox7.Text)

        End If

        TextBox10.Text = Math.Round(tbval1 + tbval2 + tbval3, 3)

    End Sub
    ''' <summary>
    ''' After initialization, re-lays the keypad when the form has one of the two device-type-1
    ''' sizes, choosing portrait or landscape from the screen. Square screens and other sizes keep
    ''' the current layout.
    ''' </summary>
    Private Sub Webmoney_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If bool_Initialize = False Then Exit Sub
            If (Me.Height = 294 And Me.Width = 240) Or (Me.Height = 214 And Me.Width = 320) Then

                If Screen.PrimaryScreen.Bounds.Width > (Screen.PrimaryScreen.Bounds.Height) Then
                    bool_Ptrt = False
                    Set_Location_Solver_NumericPad()
                Else
                    If Screen.PrimaryScreen.Bounds.Width < (Screen.PrimaryScreen.Bounds.Height) Then
                        bool_Ptrt = True
                        Set_Location_Solver_NumericPad()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates the 230 by 200 menu panel with 23 blank buttons, each wired to Menu_Click, and hides
    ''' it. Images and positions wait for Load_buttons on the first menu press.
    ''' </summary>
    Public Sub Create_Menu()
        Me.Panel_Menu = New Panel
        Me.Panel_Menu.Bounds = New Rectangle(1, 2, 230, 200)
        Me.Controls.Add(Me.Panel_Menu)
        Me.Panel_Menu.BringToFront()
        Dim i As Integer
        ReDim Menubtn(22)
        For i = 0 To 22
            Menubtn(i) = New PictureButton
            Me.Panel_Menu.Controls.Add(Menubtn(i))
            AddHandler Menubtn(i).Click, AddressOf Menu_Click
        Next
        Me.Panel_Menu.Visible = False
    End Sub
    ''' <summary>
    ''' Lays out two menu pages cut from two skin images, using each button's own position as its
    ''' crop point so the panel mirrors the image. Page one is buttons 0 to 8 in a 3 by 3 grid of 77
    ''' by 50 cells: x runs 0, 77, 154 and wraps at 231. Buttons 9 to 13 form the bottom row at y
    ''' 150. Page two, buttons 14 to 22, repeats the grid from the next image and starts hidden.
    ''' </summary>
    Public Sub Load_buttons()

        Dim i As Integer
        Dim img_Btn As Bitmap
        Dim img_Btn_pressed As Bitmap
        If Curr_Skin = 0 Then
            img_Btn = New Bitmap(AppPath() & "/Menu.gif")
            img_Btn_pressed = New Bitmap(AppPath() & "/Menu_Pressed.gif")
        Elseif Curr_Skin = 1 Then
            img_Btn = New Bitmap(AppPath() & "/Menu1.gif")
            img_Btn_pressed = New Bitmap(AppPath() & "/Menu_Pressed1.gif")
        End If
        Me.int_height = 50
        Me.int_width = 77
        Dim X As Integer = 0
        Dim Y As Integer = 0
        Dim s As String = "Menu_"
        For i = 0 To 8

            If X > 230 Then
                X = 0
                Y = Y + 50
            End If
            Me.Menubtn(i).Visible = True
            Me.Menubtn(i).Text = s & i
            Me.Menubtn(i).Bounds = New Rectangle(X, Y, int_width, int_height)
            Me.Menubtn(i).ForeColor = Color.Black
            Me.Menubtn(i).BackgroundImage = Me.Copy(img_Btn, X, Y)
            Me.Menubtn(i).PressedImage = Me.Copy(img_Btn_pressed, X, Y)
            X = X + 77
        Next
        Me.int_height = 50
        Me.int_width = 36
        X = 0
        Y = 150
        For i = 9 To 13

            ' Stepping i past 11 and moving X by 86 leaves a gap for the wide button 11, which is
            ' placed after the loop. Buttons 9 and 10 sit at x 0 and 36, button 11 at 72 (86
            ' wide), and buttons 12 and 13 at 158 and 194.
            If i = 11 Then
                i += 1
                X = X + 86
            End If
            Me.Menubtn(i).Visible = True
            Me.Menubtn(i).Text = s & i
            Me.Menubtn(i).Bounds = New Rectangle(X, Y, int_width, int_height)
            Me.Menubtn(i).ForeColor = Color.Black
            Me.Menubtn(i).BackgroundImage = Me.Copy(img_Btn, X, Y)
            Me.Menubtn(i).PressedImage = Me.Copy(img_Btn_pressed, X, Y)
            X = X + (36)
        Next
        Me.int_height = 50
        Me.int_width = 86
        X = 72
        Y = 150
        Me.Menubtn(11).Visible = True
        Me.Menubtn(11).Text = s & 11
        Me.Menubtn(11).Bounds = New Rectangle(X, Y, int_width, int_height)
        Me.Menubtn(11).ForeColor = Color.Black
        Me.Menubtn(11).BackgroundImage = Me.Copy(img_Btn, X, Y)
        Me.Menubtn(11).PressedImage = Me.Copy(img_Btn_pressed, X, Y)
        If Curr_Skin = 0 Then
            img_Btn = New Bitmap(AppPath() & "/MenuNext.gif")
            img_Btn_pressed = New Bitmap(AppPath() & "/MenuNext_Pressed.gif")
        ElseIf Curr_Skin = 1 Then
            img_Btn = New Bitmap(AppPath() & "/MenuNext1.gif")
            img_Btn_pressed = New Bitmap(AppPath() & "/MenuNext_Pressed1.gif")
        End If
        Me.int_height = 50
        Me.int_width = 77
        X = 0
        Y = 0
        For i = 14 To 22

            If X > 230 Then
                X = 0
                Y = Y + 50
            End If
            Me.Menubtn(i).Visible = False
            Me.Menubtn(i).Text = s & i
            Me.Menubtn(i).Bounds = New Rectangle(X, Y, int_width, int_height)
            Me.Menubtn(i).ForeColor = Color.Black
            Me.Menubtn(i).BackgroundImage = Me.Copy(img_Btn, X, Y)
            Me.Menubtn(i).PressedImage = Me.Copy(img_Btn_pressed, X, Y)
            X = X + 77
        Next

        bool_Menu = True
        Me.Panel_Menu.Visible = False
    End Sub
    ''' <summary>
    ''' Most entries set Category, show obj_main1 and close this form with bool_Close set, so
    ''' Webmoney_Closing does not close obj_main1 too. Menu_8 and Menu_14 go through FuncClass
    ''' instead. Menu_9 and Menu_10 hide the form rather than close it, Menu_11 swaps the two menu
    ''' pages, Menu_12 shows help and Menu_13 minimizes.
    ''' </summary>
    Private Sub Menu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            sound_play()
            Dim myPictureButton As PictureButton = CType(sender, PictureButton)
            Select Case myPictureButton.Text
                Case "Menu_0"
                    Category = 1
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_Close = True
                    Me.Close()

                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_1"
                    Category = 2
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_Close = True
                    Me.Close()

                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_2"
                    Category = 3
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_Close = True
                    Me.Close()

                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_3" 'Trigonometry
                    Category = 5
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_Close = True
                    Me.Close()

                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_4" 'conversion
                    Category = 4
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_Close = True
                    Me.Close()

                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_5" ' "Frequently Used "
                    Category = 6
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_Close = True
                    Me.Close()

                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_7" 'Complex Number
                    Category = 7
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_Close = True
                    Me.Close()
                    obj_main1.txt_From.Focus()
                    obj_main1.txt_From.Select(obj_main1.txt_From.Text.Length, 0)
                    Exit Sub

                Case "Menu_6" 'Assign Variables
                    ' Only hides the menu.
                    Me.Panel_Menu.Visible = False

                Case "Menu_8"
                    bool_EqSolve = False
                    FuncClass.mnu_Solver_Click()
                    bool_Close = True
                    Me.Close()
                    Exit Sub

                Case "Menu_14" 'Time_Date
                    bool_EqSolve = False
                    FuncClass.mnu_DateTime_Click()
                    bool_Close = True
                    Me.Close()
                    Exit Sub

                Case "Menu_15" 'Probability
                    Category = 11
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_Close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_16" 'Matrix
                    Category = 13
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_Close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub


                Case "Menu_9"
                    FuncClass.mnu_Preferences_Click()
                    Me.Panel_Menu.Visible = False
                    Me.Hide()
                    Exit Sub

                Case "Menu_10"
                    FuncClass.mnu_register_Click()
                    Me.Panel_Menu.Visible = False
                    Me.Hide()
                    Exit Sub

                Case "Menu_11"
                    ' Page one counts as showing when button 0 is visible. Buttons 9 to 13 are not
                    ' touched, so they stay on both pages.
                    If Menubtn(0).Visible Then
                        For i = 0 To 8
                            Menubtn(i).Visible = False
                        Next
                        For i = 14 To 22
                            Menubtn(i).Visible = True
                        Next
                    Else
                        For i = 0 To 8
                            Menubtn(i).Visible = True
                        Next
                        For i = 14 To 22
                            Menubtn(i).Visible = False
                        Next
                    End If
                    Exit Sub

                Case "Menu_12"
                    Help()
                    Me.Panel_Menu.Visible = False
                    Exit Sub
                Case "Menu_13"
                    Me.Panel_Menu.Visible = False
                    Dim hwnd As IntPtr
                    ' Finds this form's top-level window by its caption and minimizes it through
                    ' the Win32 calls.
                    hwnd = FindWindow(vbNullString, Me.Text)
                    Call ShowWindow(hwnd, SW_MINIMIZE)
                    Exit Sub

            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Places the menu panel for the current device type and orientation. Other device types leave
    ''' it where Create_Menu put it.
    ''' </summary>
    Private Sub Set_Location_Menu()

        Try
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Me.Panel_Menu.Top = 43
                        Me.Panel_Menu.Left = 5
                    Else
                        Me.Panel_Menu.Top = 1
                        Me.Panel_Menu.Left = 2
                    End If

                Case 2

                    Me.Panel_Menu.Top = 38
                    Me.Panel_Menu.Left = 6
            End Select
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Saves the codes, time and amounts on every close, and closes obj_main1 as well unless a menu
    ''' entry started the close.
    ''' </summary>
    Private Sub Webmoney_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Save_Data_Currency()
        If bool_Close = False Then
            obj_main1.Close()
        End If

    End Sub

    ''' <summary>
    ''' Up and Down set Category to 7 or 6 before calling Menu_Click. Left, Right and Enter are
    ''' matched but do nothing.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim Button_Text As Object
        Select Case e.KeyData
            Case Keys.Left
            Case Keys.Right
            Case Keys.Up
                Category = 7
                Menu_Click(Button_Text, e)
            Case Keys.Down
                Category = 6
                Menu_Click(Button_Text, e)
            Case Keys.Enter

        End Select

    End Sub


End Class
