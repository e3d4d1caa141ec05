Imports System.Linq
Imports System.Reflection

''' <summary>
''' The trial start (FuncClass.Intialize_Reg, as Sub Main runs it) and the licence window, which now
''' read the same registry key. No test computes or enters a valid key.
''' </summary>
Public Class LicenceTests
    Implements IDisposable

    Private ReadOnly func As New FuncClass()
    Private ReadOnly dialogs As New DialogHelper()

    Public Sub Dispose() Implements IDisposable.Dispose
        dialogs.Dispose()
    End Sub

    ' Module2 and the forms' controls are Friend: reached by name.
    Private Shared Function Prog(ByVal name As String) As Object
        Return GetType(FuncClass).Assembly.GetType("MxCalcSE.Module2").GetField(name).GetValue(Nothing)
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
    End Function

    ''' <summary>
    ''' Starts the program and returns the window it runs, closed once its Load (which ends with a
    ''' message box) is through: after two ticks in a row with the window up and no message box
    ''' (a close inside Load stalls Mono's message loop).
    ''' </summary>
    Private Function Start() As Form
        Dim shown As Form = Nothing, clear As Integer
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        shown = Prog(If(Prog("App_State") = 1, "obj_Lic", "obj_main1"))
                                        If shown Is Nothing OrElse shown.IsDisposed OrElse Not shown.Visible OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "MessageBoxForm") Then
                                            clear = 0
                                        Else
                                            clear += 1
                                            If clear = 2 Then closer.Stop() : shown.Close()
                                        End If
                                    End Sub
            closer.Start()
            func.Intialize_Reg()
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub EachStart_CountsOneUse()
        Dim before As Integer = Val(func.Get_Set_Count)
        Assert.IsType(Of Global.MxCalcSE.MxCalcSE)(Start())
        Assert.Equal(CStr(before + 1), func.Get_Set_Count)
        Assert.Contains("Evaluation Version will Expire After " & (15 - before) & " Uses. Please Register", dialogs.Seen)
    End Sub

    <Fact>
    Public Sub StartAfterTheFifteenthUse_OpensTheLicenceWindow()
        Start()
        Dim count As String = func.Get_Set_Count, serial As String = func.Get_Set_Serial
        Try
            ' Fifteen uses: the count and the serial's use field (its two digits before the last two).
            func.Get_Set_Count = "15"
            func.Get_Set_Serial = Left(serial, Len(serial) - 4) & "15" & Right(serial, 2)
            Dim shown As Form = Start()
            Assert.IsType(Of frmLicense)(shown)
            Assert.Equal("Evaluation version has expired.", Ctl(shown, "lblEvalMessage").Text)
            Assert.StartsWith(Left(serial, Len(serial) - 4), Ctl(shown, "txtserial").Text)
            Assert.Equal("16", func.Get_Set_Count)
        Finally
            ' Puts the trial state back for the other tests of the run.
            func.Get_Set_Count = count
            func.Get_Set_Serial = serial
        End Try
    End Sub

    ''' <summary>The licence window as the menu opens it after a start.</summary>
    <Fact>
    Public Sub AnInvalidKey_IsRefused()
        Start()
        FuncClass.mnu_register_Click()
        Using lic As Form = Prog("obj_Lic")
            Ctl(lic, "txtKey").Text = "not-a-key"
            CType(Ctl(lic, "cmdKey"), Button).PerformClick()
            Assert.Contains("Invalid Key. Please try again.", dialogs.Seen)
            Assert.Equal("", Ctl(lic, "txtKey").Text)
        End Using
    End Sub
End Class
