Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices

''' <summary>
''' Runs the main window and plays the user: its keys are clicked, its lists picked from. The
''' program's module and the window's controls are Friend, so they are reached by name.
''' MxCalcData.xml next to the program is put back after each test.
''' </summary>
Public MustInherit Class MainWindowTest
    Implements IDisposable

    Protected Shared ReadOnly Dir As String = Path.GetDirectoryName(GetType(Global.MxCalcSE.MxCalcSE).Assembly.Location)
    Private Shared ReadOnly M2 As Type = GetType(Global.MxCalcSE.MxCalcSE).Assembly.GetType("MxCalcSE.Module2")
    Private ReadOnly saved As String = File.ReadAllText(Path.Combine(Dir, "MxCalcData.xml"))
    Protected ReadOnly Dialogs As New DialogHelper()
    Protected Main As Global.MxCalcSE.MxCalcSE

    Public Sub Dispose() Implements IDisposable.Dispose
        Dialogs.Dispose()
        File.WriteAllText(Path.Combine(Dir, "MxCalcData.xml"), saved)
        Global_("Curr_Skin") = 0
    End Sub

    Protected Property Global_(ByVal name As String) As Object
        Get
            Return M2.GetField(name).GetValue(Nothing)
        End Get
        Set(ByVal value As Object)
            M2.GetField(name).SetValue(Nothing, value)
        End Set
    End Property

    ''' <summary>
    ''' Runs the main window as FuncClass does, fitted to the screen's work area. Once its Load is
    ''' through, script plays the user; then the window is closed, which saves.
    ''' </summary>
    Protected Sub Run(ByVal script As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Main = New Global.MxCalcSE.MxCalcSE()
        Global_("obj_main1") = Main
        M2.GetMethod("Fit_WorkArea").Invoke(Nothing, {Main})
        Using go As New Timer With {.Interval = 250}
            AddHandler go.Tick, Sub()
                                    If Not CBool(Ctl(Main, "bool_Intialize")) Then Exit Sub
                                    go.Stop()
                                    Try
                                        script()
                                    Catch ex As Exception
                                        failure = ExceptionDispatchInfo.Capture(ex)
                                    End Try
                                    Main.Close()
                                End Sub
            go.Start()
            Application.Run(Main)
        End Using
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Protected Shared Function Ctl(ByVal owner As Object, ByVal name As String) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim p As PropertyInfo = owner.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then Return p.GetValue(owner)
        Return owner.GetType().GetField(name, flags).GetValue(owner)
    End Function

    Protected Shared Sub Click(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks the visible keys with these command Texts, on the window or its panels.</summary>
    Protected Shared Sub Press(ByVal owner As Control, ByVal ParamArray keys() As String)
        For Each k As String In keys
            Dim key As Control = Find(owner, k)
            Assert.True(key IsNot Nothing, "no key " & k)
            Click(key)
        Next
    End Sub

    Private Shared Function Find(ByVal owner As Control, ByVal text As String) As Control
        For Each c As Control In owner.Controls
            If TypeOf c Is PictureButton AndAlso c.Visible AndAlso c.Text = text Then Return c
            Dim inner As Control = Find(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Protected Shared Sub Pick(ByVal list As ListBox, ByVal item As String)
        list.SelectedIndex = list.FindStringExact(item)
        Application.DoEvents()
    End Sub
End Class

Public Class UnitConverterTests
    Inherits MainWindowTest

    Private ReadOnly Property From_ As TextBox
        Get
            Return Ctl(Main, "txt_From")
        End Get
    End Property

    Private ReadOnly Property To_ As TextBox
        Get
            Return Ctl(Main, "txt_To")
        End Get
    End Property

    ''' <summary>Opens the converter from the menu and picks a property and the two units.</summary>
    Private Sub Choose(ByVal prop As String, ByVal fromUnit As String, ByVal toUnit As String)
        Press(Main, "MENU", "Menu_7", "Unitbtn_0")
        Pick(Ctl(Main, "lst_Prop"), prop)
        Press(Main, "Unitbtn_1")
        Pick(Ctl(Main, "lst_From_To"), fromUnit)
        Press(Main, "Unitbtn_2")
        Pick(Ctl(Main, "lst_From_To"), toUnit)
    End Sub

    ''' <summary>
    ''' 1000 m typed with the keypad give 1 km; typed into To, 2 km give 2000 m; a new From unit
    ''' converts again; CLEAR, CHS and the constants list act on the focused box; after a restart
    ''' the property, units and values are back.
    ''' </summary>
    <Fact>
    Public Sub ConvertsBothWays_AndComesBackAfterRestart()
        Run(Sub()
                Choose("Length", "Metre", "Kilometre")
                From_.Focus()
                Press(Main, "1", "0", "0", "0")
                Assert.Equal("1", To_.Text)

                To_.Focus()
                Press(Main, "CLEAR")
                Assert.Equal("", From_.Text & To_.Text)
                Press(Main, "2")
                Assert.Equal("2000", From_.Text)

                Press(Main, "Unitbtn_1")
                Pick(Ctl(Main, "lst_From_To"), "Centimetre")
                Assert.Equal("200000", From_.Text)
                Assert.Equal("2", To_.Text)

                Press(Main, "CHS")
                Assert.Equal("-200000", From_.Text)
                Assert.Equal("-2", To_.Text)

                Press(Main, "Unitbtn_4")
                Pick(Ctl(Main, "cbConstant"), "PI")
                Assert.Equal(3.1415926535, CDbl(From_.Text))
            End Sub)
        Run(Sub()
                Assert.Equal(7, Global_("Category"))
                Assert.Equal("Length", CType(Ctl(Main, "lbl_Property"), Label).Text)
                Assert.Equal("Centimetre", CType(Ctl(Main, "lbl_From"), Label).Text)
                Assert.Equal("Kilometre", CType(Ctl(Main, "lbl_To"), Label).Text)
                Assert.Equal(3.1415926535, CDbl(From_.Text))
                Assert.Equal(0.000031415926535, CDbl(To_.Text), 15)
            End Sub)
    End Sub

    ''' <summary>
    ''' The converted box does not convert back: with 2 fixed decimals, 1 inch shows 0.03 m, which
    ''' read back as inches would turn the typed 1 into 1.18.
    ''' </summary>
    <Fact>
    Public Sub ConvertedValue_IsNotConvertedBack()
        Run(Sub()
                Global_("Dec_Type") = 1
                Global_("DecP") = 2
                Choose("Length", "Inch", "Metre")
                From_.Focus()
                Press(Main, "1")
                Assert.Equal("1", From_.Text)
                Assert.Equal(0.03.ToString("F2"), To_.Text)
            End Sub)
    End Sub
End Class
