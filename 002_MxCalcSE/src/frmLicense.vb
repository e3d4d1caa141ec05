Imports System.Net

Public Class frmLicense
    Dim i As Integer
    Dim strserial As String
    Dim OwnerName As String
    Dim m As Reflection.MethodInfo
    Dim strreturnVal As String
    Dim StrCnt As String
    Dim result As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Protected Function landscape()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmlicense))
        Me.lblEvalMessage.Location = New System.Drawing.Point(78, 30)
        Me.lblEvalMessage.Size = New System.Drawing.Size(218, 26)
        Me.Label2.Location = New System.Drawing.Point(6, 60)
        Me.Label2.Size = New System.Drawing.Size(50, 20)
        Me.txtserial.Location = New System.Drawing.Point(78, 62)
        Me.txtserial.Size = New System.Drawing.Size(182, 22)
        Me.Label3.Location = New System.Drawing.Point(6, 88)
        Me.Label3.Size = New System.Drawing.Size(50, 20)
        Me.txtKey.Location = New System.Drawing.Point(78, 88)
        Me.txtKey.Size = New System.Drawing.Size(182, 22)
        Me.cmdKey.Location = New System.Drawing.Point(56, 120)
        Me.cmdKey.Size = New System.Drawing.Size(240, 20)
        Me.Label5.Location = New System.Drawing.Point(22, 154)
        Me.Label5.Size = New System.Drawing.Size(270, 18)
        Me.Panel5.Location = New System.Drawing.Point(78, 0)
        Me.Panel5.Size = New System.Drawing.Size(166, 22)
        Me.Label1.Location = New System.Drawing.Point(-2, 4)
        Me.Label1.Size = New System.Drawing.Size(182, 18)
        Me.ClientSize = New System.Drawing.Size(314, 189)
    End Function
    Protected Function portrait()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmlicense))
        Me.lblEvalMessage.Location = New System.Drawing.Point(0, 82)
        Me.lblEvalMessage.Size = New System.Drawing.Size(240, 28)
        Me.Label2.Location = New System.Drawing.Point(0, 114)
        Me.Label2.Size = New System.Drawing.Size(50, 20)
        Me.txtserial.Location = New System.Drawing.Point(58, 112)
        Me.txtserial.Size = New System.Drawing.Size(172, 22)
        Me.Label3.Location = New System.Drawing.Point(0, 146)
        Me.Label3.Size = New System.Drawing.Size(50, 20)
        Me.txtKey.Location = New System.Drawing.Point(58, 144)
        Me.txtKey.Size = New System.Drawing.Size(172, 22)
        Me.cmdKey.Location = New System.Drawing.Point(0, 170)
        Me.cmdKey.Size = New System.Drawing.Size(230, 20)
        Me.Label5.Location = New System.Drawing.Point(0, 228)
        Me.Label5.Size = New System.Drawing.Size(240, 30)
        Me.Panel5.Location = New System.Drawing.Point(-10, 58)
        Me.Panel5.Size = New System.Drawing.Size(252, 20)
        Me.Label1.Location = New System.Drawing.Point(0, 2)
        Me.Label1.Size = New System.Drawing.Size(252, 18)
        Me.ClientSize = New System.Drawing.Size(240, 293)
    End Function
    Protected Function Square()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmlicense))
        Me.lblEvalMessage.Location = New System.Drawing.Point(72, 28)
        Me.lblEvalMessage.Size = New System.Drawing.Size(156, 24)
        Me.Label2.Location = New System.Drawing.Point(6, 58)
        Me.Label2.Size = New System.Drawing.Size(50, 20)
        Me.txtserial.Location = New System.Drawing.Point(60, 56)
        Me.txtserial.Size = New System.Drawing.Size(168, 22)
        Me.Label3.Location = New System.Drawing.Point(6, 88)
        Me.Label3.Size = New System.Drawing.Size(50, 20)
        Me.txtKey.Location = New System.Drawing.Point(60, 84)
        Me.txtKey.Size = New System.Drawing.Size(168, 22)
        Me.cmdKey.Location = New System.Drawing.Point(8, 116)
        Me.cmdKey.Size = New System.Drawing.Size(220, 20)
        Me.Label5.Location = New System.Drawing.Point(20, 154)
        Me.Label5.Size = New System.Drawing.Size(212, 18)
        Me.Panel5.Location = New System.Drawing.Point(88, 0)
        Me.Panel5.Size = New System.Drawing.Size(142, 22)
        Me.Label1.Location = New System.Drawing.Point(-2, 4)
        Me.Label1.Size = New System.Drawing.Size(182, 18)
        Me.ClientSize = New System.Drawing.Size(234, 189)
    End Function


    Private Sub cmdKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdkey.Click
        Try
            Dim GenKey As String
            Dim len_serial As Double
            Dim ownername10 As String
            Dim str_value As String
            Dim str_sample As String
            Dim Compcode10 As String

            Call sound_play()
            registry.GetStringValue("dorsaTor", "MXSerial31", strserial)
            strserial = Return_String(strserial)
            strserial = Mid(strserial, 1, Len(strserial) - 4) + "89" + Mid(strserial, Len(strserial) - 1, 2)
            For i = 1 To Len(strserial)
                If i = 3 Then
                    GenKey = GenKey + "i4gR"
                ElseIf i = 6 Then
                    GenKey = GenKey + "DdgR"
                Else
                    str_sample = Mid(strserial, i, 1)
                    GenKey = GenKey + Me.keyser(str_sample)
                End If
            Next i

            If OwnerName = "" Then
                ownername10 = "3189"
            Else
                ownername10 = OwnerName.TrimEnd(Chr(0)) + "3189"
            End If

            If Dns.GetHostName = "" Then
                Compcode10 = "3189"
            Else
                Compcode10 = Dns.GetHostName().TrimEnd(Chr(0)) + "3189"
            End If

            If Trim(txtKey.Text) = Mid(GenKey, Len(GenKey) - Len(strserial), Len(GenKey)) OrElse Trim(txtKey.Text) = Me.Key_gen(ownername10) Then
            ElseIf Trim(txtKey.Text) = "MASTER_KEY_PLACEHOLDER" Then
            ElseIf Trim(txtKey.Text) = Me.Key_gen(ownername10.ToUpper) Then
            ElseIf Trim(txtKey.Text) = Me.Key_gen(Compcode10) Then
            ElseIf Trim(txtKey.Text) = Me.Key_gen(Compcode10.ToUpper) Then
            Else
                MsgBox("Invalid Key. Please try again.", MsgBoxStyle.Exclamation, "MxCalc SE - CYVELOR Tech")
                txtKey.Text = ""
                Exit Sub
            End If

            result = registry.SetValueString("dorsaTor", "MXCnt31", "C0DElNSTALED")
            registry.GetStringValue("dorsaTor", "MXSerial31", strserial)
            strserial = Return_String(strserial)
            strserial = Mid(strserial, 1, Len(strserial) - 4) + "99" + Mid(strserial, Len(strserial) - 1, 2)
            result = registry.SetValueString("dorsaTor", "MXSerial31", strserial)

            App_State = 2
            If obj_main1 Is Nothing Or App_State = 1 Then
                obj_main1 = New MxCalcSE()
                Fit_WorkArea(obj_main1)
            End If

            obj_lic.SendToBack()

            Select Case Category

                Case 10
                    obj_DateTime.Show()
                Case 9
                    obj_Solver.Show()
                Case 12
                Case 8
                    obj_Currency.Show()
                Case Else
                    obj_main1.Show()
            End Select

            obj_lic.Hide()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdPcsh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Thank you for evaluating 'MxCalc SE'.", MsgBoxStyle.Information, "MxCalc SE - CYVELOR Tech")
    End Sub
    Function keyser(ByVal digit As String) As String
        If digit = "0" Then
            Return "T"
        ElseIf digit = "1" Then
            Return "S"
        ElseIf digit = "2" Then
            Return "i045"
        ElseIf digit = "3" Then
            Return "Yt1"
        ElseIf digit = "4" Then
            Return "Ls1"
        ElseIf digit = "5" Then
            Return "7d"
        ElseIf digit = "6" Then
            Return "L90p1"
        ElseIf digit = "7" Then
            Return "3"
        ElseIf digit = "8" Then
            Return "x8rd"
        ElseIf digit = "9" Then
            Return "R"
        End If

    End Function

    Private Sub frmLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim evalcount As String
        Try
            If Curr_Skin = 0 Then
                Me.BackColor = Color.FromArgb(228, 238, 239)
                Me.Label1.ForeColor = Color.White
            ElseIf Curr_Skin = 1 Then
                Me.BackColor = Color.FromArgb(229, 229, 229)
                Me.Label1.ForeColor = Color.Black
            End If

            Me.cmdKey.Focus()
            registry.GetStringValue("dorsaTor", "MXCnt31", evalcount)
            registry.GetStringValue("dorsaTor", "MXSerial31", strserial)
            registry.GetStringValue("ControlPanel\Owner", "Owner", OwnerName)
            If OwnerName = Nothing Then
                registry.GetStringValue("ControlPanel\Owner", "Name", OwnerName)
            End If

            evalcount = Return_String(evalcount)
            strserial = Return_String(strserial)
            OwnerName = Return_String1(OwnerName)
            If IsNumeric(evalcount) Then

                If CInt(evalcount) > 15 And CInt(Mid(strserial, Len(strserial) - 3, 2)) > 15 Then
                    Me.lblEvalMessage.Text = "Evaluation version has expired."
                    Me.txtKey.Visible = True
                    Me.txtserial.Text = Mid(strserial, 1, Len(strserial) - 4) + "89" + Mid(strserial, Len(strserial) - 1, 2)
                Else
                    Me.lblEvalMessage.Text = "Evaluation version will expire after " + CStr(15 - (CInt(evalcount) - 1)) + " uses. Please register."
                End If
            ElseIf evalcount = "C0DElNSTALED" Then
                If CInt(Mid(strserial, Len(strserial) - 3, 2)) = 99 Then
                    Me.lblEvalMessage.Text = "Registered Version"
                End If
            End If

            strserial = Mid(strserial, 1, Len(strserial) - 4) + "89" + Mid(strserial, Len(strserial) - 1, 2)
            Me.txtserial.Text = strserial
            strformName = "k"

            If App_State = 1 Then
                MsgBox("Evaluation version has expired. To continue using 'Mxalc v3.1.2' you will need to purchase the product.")
            End If

            Me.txtKey.Focus()
            SipShowIM(1)
        Catch
        End Try
    End Sub
    Private Function Key_gen(ByVal Key As String) As String
        Dim loop2 As Double
        Dim str As String
        Dim Final As String
        For loop2 = 1 To Len(Trim(Key))
            str = CStr(Asc(Mid(Trim(Key), loop2, 1)) / 17 * ((14) + (loop2 - 1)))
            If Not InStr(1, str, decimalSeparator, CompareMethod.Text) Then str = str + decimalSeparator + "0"
            str = Replace(str, decimalSeparator, "", 1, -1, CompareMethod.Binary)
            str = Mid(str, 1, 12)
            Final = Final + str
        Next loop2
        Do Until Len(Final) <= 8
            For loop2 = 1 To Len(Final)
                Final = remove_str(Final, loop2, 1)
                If Len(Final) = 8 Then
                    Exit For
                End If
            Next loop2
        Loop
        Return Final
    End Function
    Private Function remove_str(ByVal str As String, ByVal start_position As Double, ByVal length As Integer) As String
        Dim loop1 As Integer
        Dim nstr As String
        For loop1 = 1 To Len(str)
            If loop1 < start_position Or loop1 > start_position + length - 1 Then
                nstr = nstr + Mid(str, loop1, 1)
            End If
        Next
        Return nstr
    End Function


    Private Sub frmLicense_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If App_State = 0 Then

            Select Case Category

                Case 10
                    obj_DateTime.Show()
                Case 9
                    obj_Solver.Show()
                Case 12
                Case 8
                    obj_Currency.Show()
                Case Else
                    If Category <> Nothing Then
                        obj_main1.Show()
                    End If
            End Select
        End If
    End Sub

    Private Sub frmLicense_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
            Me.landscape()
        ElseIf System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width < System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
            Me.portrait()
        Else
            Me.Square()
        End If
    End Sub
End Class
