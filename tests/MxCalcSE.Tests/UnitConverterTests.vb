Public Class UnitConverterTests
    Inherits MainFormDriver

    Private ReadOnly Property From_ As TextBox
        Get
            Return Ctl("txt_From")
        End Get
    End Property

    Private ReadOnly Property To_ As TextBox
        Get
            Return Ctl("txt_To")
        End Get
    End Property

    ''' <summary>Opens the converter from the menu and picks a property and the two units.</summary>
    Private Sub Choose(ByVal prop As String, ByVal fromUnit As String, ByVal toUnit As String)
        Press("MENU Menu_7 Unitbtn_0")
        Pick(Ctl("lst_Prop"), prop)
        Press("Unitbtn_1")
        Pick(Ctl("lst_From_To"), fromUnit)
        Press("Unitbtn_2")
        Pick(Ctl("lst_From_To"), toUnit)
    End Sub

    ''' <summary>
    ''' 1000 m typed with the keypad give 1 km; typed into To, 2 km give 2000 m; a new From unit
    ''' converts again; CLEAR, CHS and the constants list act on the focused box; after a restart
    ''' the property, units and values are back.
    ''' </summary>
    <Fact>
    Public Sub ConvertsBothWays_AndComesBackAfterRestart()
        Choose("Length", "Metre", "Kilometre")
        From_.Focus()
        Press("1 0 0 0")
        Assert.Equal("1", To_.Text)

        To_.Focus()
        Press("CLEAR")
        Assert.Equal("", From_.Text & To_.Text)
        Press("2")
        Assert.Equal("2000", From_.Text)

        Press("Unitbtn_1")
        Pick(Ctl("lst_From_To"), "Centimetre")
        Assert.Equal("200000", From_.Text)
        Assert.Equal("2", To_.Text)

        Press("CHS")
        Assert.Equal("-200000", From_.Text)
        Assert.Equal("-2", To_.Text)

        Press("Unitbtn_4")
        Pick(Ctl("cbConstant"), "PI")
        Assert.Equal(3.1415926535, CDbl(From_.Text))

        Restart()
        Assert.Equal(7, Global_("Category"))
        Assert.Equal("Length", CType(Ctl("lbl_Property"), Label).Text)
        Assert.Equal("Centimetre", CType(Ctl("lbl_From"), Label).Text)
        Assert.Equal("Kilometre", CType(Ctl("lbl_To"), Label).Text)
        Assert.Equal(3.1415926535, CDbl(From_.Text))
        Assert.Equal(0.000031415926535, CDbl(To_.Text), 15)
    End Sub

    ''' <summary>
    ''' The converted box does not convert back: with 2 fixed decimals, 1 inch shows 0.03 m, which
    ''' read back as inches would turn the typed 1 into 1.18.
    ''' </summary>
    <Fact>
    Public Sub ConvertedValue_IsNotConvertedBack()
        Global_("Dec_Type") = 1
        Global_("DecP") = 2
        Choose("Length", "Inch", "Metre")
        From_.Focus()
        Press("1")
        Assert.Equal("1", From_.Text)
        Assert.Equal(0.03.ToString("F2"), To_.Text)
    End Sub
End Class
