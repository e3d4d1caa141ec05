' Shows the about screen. On load it picks a background colour and a picture from ImageList1
' according to the current skin, then fills txtserialz from a string read from the registry. On
' closing it shows again the form that matches Category.
Option Strict OFF
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class frmAbout

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

    Dim m As System.Reflection.MethodInfo

    Protected Sub ShowResultLine(ByVal line As String)

    End Sub

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only skin values 0 and 1 are handled. Any other value leaves the colour and picture set
        ' by the designer.
        If Curr_Skin = 0 Then
            Me.BackColor = Color.FromArgb(228, 238, 239)
            PictureBox2.Image = ImageList1.Images(0)
        ElseIf Curr_Skin = 1 Then
            Me.BackColor = Color.FromArgb(229, 229, 229)
            PictureBox2.Image = ImageList1.Images(1)
        End If
        registry.GetStringValue("dorsaTor", "MXSerial31", strserial)
        Me.txtserialz.Text = Return_String(strserial)
    End Sub
    Private Sub Panel5_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim Brush As New SolidBrush(Color.FromArgb(239, 130, 82))
        Dim BlackPen As New Pen(Color.Black)
        e.Graphics.DrawRectangle(BlackPen, 0, 0, 188, 23)
        BlackPen.Dispose()
    End Sub
    Private Sub frmAbout_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' Categories 12 and 0 both reopen nothing. Categories 10, 9 and 8 reopen their own forms,
        ' and every other value reopens obj_main1.
        Select Case Category
            Case 10
                obj_DateTime.Show()
            Case 9
                obj_Solver.Show()
            Case 12

            Case 8
                obj_Currency.Show()
            Case Else
                If Not Category = 0 Then
                    obj_main1.Show()
                End If

        End Select
        Dim vl As Integer
    End Sub

End Class
