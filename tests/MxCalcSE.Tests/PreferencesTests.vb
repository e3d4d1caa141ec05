Imports System.IO
Imports System.Linq

Public Class PreferencesTests
    Inherits MainFormDriver

    ''' <summary>Menu_9 of the window opens Preferences; the settings are chosen and it is closed.</summary>
    Private Sub SetPreferences(ByVal window As Control, ByVal menuKey As String, ByVal gray As Boolean, ByVal sound As String, ByVal decp As Integer)
        Press(window, menuKey & " Menu_9")
        Dim pref As Form = Global_("obj_Pref")
        CType(Ctl(pref, If(gray, "rdoGray", "rdoGreen")), RadioButton).Checked = True
        CType(Ctl(pref, sound), RadioButton).Checked = True
        CType(Ctl(pref, "rdoEuropean"), RadioButton).Checked = True
        CType(Ctl(pref, "nudDecP"), NumericUpDown).Value = decp
        pref.Close()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' With 2 decimal places in the fixed mode 2/3 shows 0.67; sound None, the European date
    ''' format and the decimal places come back after a restart. (Whether a key sounds cannot be
    ''' seen here: with no audio device the sound stand-in plays nothing at any setting.)
    ''' </summary>
    <Fact>
    Public Sub DecimalPlaces_TakeEffect_AndSettingsSurviveRestart()
        SetPreferences(f, "MENU", False, "rdoNone", 2)
        Assert.True(f.Visible)
        Press("Pic_Dec CLEAR 2 / 3 =")
        Assert.Equal("=  " & 0.67.ToString("F2"), CType(Ctl("lbl_Answer"), Label).Text)

        Restart()
        Assert.Equal(2, Global_("Pref_Sound"))
        Assert.Equal(1, Global_("Pref_DateTime"))
        Assert.Equal(2, Global_("DecP"))
    End Sub

    ''' <summary>
    ''' The gray skin: the main window cuts its keys again from the "1" files (here a red
    ''' MxCalc_Potrait1.gif) and turns gray.
    ''' </summary>
    <Fact>
    Public Sub GraySkin_ReloadsMainKeysFromSkin1Files()
        Dim sheet As String = Path.Combine(Dir, "MxCalc_Potrait1.gif")
        Dim original As Byte() = File.ReadAllBytes(sheet)
        Try
            Using red As New Bitmap(240, 294)
                Graphics.FromImage(red).Clear(Color.Red)
                red.Save(sheet, Imaging.ImageFormat.Gif)
            End Using
            SetPreferences(f, "MENU", True, "rdoLoud", 4)
            Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb(), f.BackColor.ToArgb())
            Dim seven As PictureButton = f.Controls.OfType(Of PictureButton)().Single(Function(k) k.Visible And k.Text = "7")
            Using b As New Bitmap(sheet)
                Assert.Equal(b.GetPixel(5, 155), CType(seven.BackgroundImage, Bitmap).GetPixel(1, 1))
            End Using
        Finally
            File.WriteAllBytes(sheet, original)
        End Try
    End Sub

    ''' <summary>
    ''' Opened from the solver, the gray skin gives the solver new keys, each in the place and
    ''' visibility of the one it replaces, and its gray colour; the solver is shown again.
    ''' </summary>
    <Fact>
    Public Sub GraySkin_FromSolver_RebuildsItsKeys()
        Press("MENU Menu_8")
        Dim solver As Form = Global_("obj_Solver")
        Dim oldKeys = solver.Controls.OfType(Of PictureButton)().ToArray()
        Dim before = oldKeys.Select(Function(k) k.Text & k.Bounds.ToString() & k.Visible).ToArray()
        SetPreferences(solver, "btn_Menu", True, "rdoLoud", 4)
        Dim keys = solver.Controls.OfType(Of PictureButton)().ToArray()
        Assert.True(solver.Visible)
        Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb(), solver.BackColor.ToArgb())
        Assert.Empty(keys.Intersect(oldKeys))
        Assert.Equal(before, keys.Select(Function(k) k.Text & k.Bounds.ToString() & k.Visible).ToArray())
    End Sub
End Class
