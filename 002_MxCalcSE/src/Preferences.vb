Option Strict Off
Option Explicit On

Imports System.ComponentModel

''' <summary>
''' Sets the skin, the key sound, the date format and the decimal places, and brings back the
''' screen that opened it when it closes. The settings take effect as it closes.
''' </summary>
Public Class Preferences

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Preferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Curr_Skin = Skin.Green Then
            Me.BackColor = Color.FromArgb(228, 238, 239)
        ElseIf Curr_Skin = Skin.Gray Then
            Me.BackColor = Color.FromArgb(229, 229, 229)
        End If
        rdoGreen.Checked = (Curr_Skin = Skin.Green)
        rdoGray.Checked = (Curr_Skin = Skin.Gray)
        rdoLoud.Checked = (Pref_Sound = Sound_Type.Loud)
        rdoSoft.Checked = (Pref_Sound = Sound_Type.Soft)
        rdoNone.Checked = (Pref_Sound = Sound_Type.None)
        rdoUS.Checked = (Pref_DateTime = DateTime_Format.US)
        rdoEuropean.Checked = (Pref_DateTime = DateTime_Format.European)
        nudDecP.Value = DecP
    End Sub

    ''' <summary>
    ''' Category picks the screen to show again, as in frmAbout_Closing. After a change of skin
    ''' that screen, and the main screen that stays open behind the others, build their keys again
    ''' from the new skin's files.
    ''' </summary>
    Private Sub Preferences_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Dim new_Skin As Integer = Skin.Green
        If rdoGray.Checked Then new_Skin = Skin.Gray
        bool_SkinChanged = (new_Skin <> Curr_Skin)
        Curr_Skin = new_Skin
        If rdoLoud.Checked Then
            Pref_Sound = Sound_Type.Loud
        ElseIf rdoSoft.Checked Then
            Pref_Sound = Sound_Type.Soft
        ElseIf rdoNone.Checked Then
            Pref_Sound = Sound_Type.None
        End If
        If rdoUS.Checked Then
            Pref_DateTime = DateTime_Format.US
        ElseIf rdoEuropean.Checked Then
            Pref_DateTime = DateTime_Format.European
        End If
        DecP = CInt(nudDecP.Value)

        If bool_SkinChanged Then obj_main1.Reload_Skin()
        Select Case Category
            Case 10
                obj_DateTime.Show()
                If bool_SkinChanged Then Reload_Keys(obj_DateTime, obj_DateTime.Panel_Menu)
            Case 9
                obj_Solver.Show()
                If bool_SkinChanged Then Reload_Keys(obj_Solver, obj_Solver.Panel_Menu)
            Case 12

            Case 8
                obj_Currency.Show()
                If bool_SkinChanged Then Reload_Keys(obj_Currency, obj_Currency.Panel_Menu)
            Case Else
                If Not Category = 0 Then
                    obj_main1.Show()
                End If
        End Select
        bool_SkinChanged = False
    End Sub

    ''' <summary>
    ''' Builds the keys and menu of the currency, solver or date/time screen again with the
    ''' screen's own Create_Keypad, Create_Menu, apply_style and Load_buttons, which take the
    ''' images and colour of Curr_Skin, in the order its Load uses. Each new key takes the place
    ''' and visibility of the old key with the same Text in the same container, and the old keys
    ''' and menu panel are removed. The screen must be shown: a hidden screen's keys all read as
    ''' hidden.
    ''' </summary>
    Private Sub Reload_Keys(ByVal frm As Object, ByVal menu As Panel)
        Dim old_Keys As New ArrayList
        Find_Keys(frm, menu, old_Keys)
        frm.Controls.Remove(menu)
        frm.Create_Keypad()
        frm.Create_Menu()
        If Curr_Skin = Skin.Green Then
            frm.apply_style(Color.FromArgb(82, 118, 135))
        ElseIf Curr_Skin = Skin.Gray Then
            frm.apply_style(Color.FromArgb(128, 128, 128))
        End If
        frm.Load_buttons()
        Dim new_Keys As New ArrayList
        Find_Keys(frm, Nothing, new_Keys)
        For Each old_Key As PictureButton In old_Keys
            For Each new_Key As PictureButton In new_Keys
                If new_Key.Parent Is old_Key.Parent And new_Key.Text = old_Key.Text And Not old_Keys.Contains(new_Key) Then
                    new_Key.Bounds = old_Key.Bounds
                    new_Key.Visible = old_Key.Visible
                    Exit For
                End If
            Next
            old_Key.Parent.Controls.Remove(old_Key)
            old_Key.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Adds the keys on ctl and on its panels to keys, leaving out those on the menu panel.
    ''' </summary>
    Private Sub Find_Keys(ByVal ctl As Control, ByVal menu As Control, ByVal keys As ArrayList)
        For Each child As Control In ctl.Controls
            If TypeOf child Is PictureButton Then
                keys.Add(child)
            ElseIf Not child Is menu Then
                Find_Keys(child, menu, keys)
            End If
        Next
    End Sub

End Class
