Imports System.Linq
Imports MxCalcSE

Public Class StartTests
    Const Notice As String = "Evaluation Version will Expire After 15 Uses. Please Register"

    ''' <summary>
    ''' Sub Main's start on a fresh trial (no "dorsaTor" key in the registry store): the notice
    ''' counts 15 uses left, the main window gets the portrait work area of the 240x320 screen with
    ''' its skinned keys placed, and the store counts one use.
    ''' </summary>
    <Fact>
    Public Sub FirstStart_ShowsPlacedKeypad_AndCountsOneUse()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("dorsaTor", False)
        Dim main As Global.MxCalcSE.MxCalcSE = Nothing
        Dim keys As PictureButton() = {}
        Dim deadline As Date = Now.AddSeconds(60)
        Using dialogs As New DialogHelper(), watch As New Timer With {.Interval = 250}
            ' Once the notice is answered and Load is through (bool_Intialize), the keys are read and the window
            ' closed, which ends Application.Run in Intialize_Reg.
            AddHandler watch.Tick, Sub()
                                       main = Application.OpenForms.OfType(Of Global.MxCalcSE.MxCalcSE)().FirstOrDefault()
                                       If main IsNot Nothing AndAlso dialogs.Seen.Contains(Notice) AndAlso CBool(main.GetType().GetField("bool_Intialize", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main)) Then
                                           keys = main.Controls.OfType(Of PictureButton)().Where(Function(k) k.Visible).ToArray()
                                           watch.Stop()
                                           main.Close()
                                       ElseIf Now > deadline Then
                                           watch.Stop()
                                           Application.Exit()
                                       End If
                                   End Sub
            watch.Start()
            Call New FuncClass().Intialize_Reg()
            Assert.Contains(Notice, dialogs.Seen)
        End Using
        Assert.Equal(New Size(240, 294), main.Size)
        Assert.Equal(New Rectangle(164, 43, 73, 26), keys.Single(Function(k) k.Text = "MENU").Bounds)
        Assert.Equal(New Rectangle(4, 154, 45, 33), keys.Single(Function(k) k.Text = "7").Bounds)
        Assert.All(keys, Sub(k) Assert.NotNull(k.BackgroundImage))
        Assert.Equal("1", New FuncClass().Get_Set_Count)
    End Sub
End Class
