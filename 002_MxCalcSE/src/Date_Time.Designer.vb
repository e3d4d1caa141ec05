Partial Public Class Date_Time
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txt_tTSec = New System.Windows.Forms.TextBox()
        Me.txt_tTDay = New System.Windows.Forms.TextBox()
        Me.txt_tTMin = New System.Windows.Forms.TextBox()
        Me.txt_tTHour = New System.Windows.Forms.TextBox()
        Me.txt_tFSec = New System.Windows.Forms.TextBox()
        Me.txt_tFDay = New System.Windows.Forms.TextBox()
        Me.txt_tFMin = New System.Windows.Forms.TextBox()
        Me.txt_tFHour = New System.Windows.Forms.TextBox()
        Me.lbl_TDay = New System.Windows.Forms.Label()
        Me.lbl_FDay = New System.Windows.Forms.Label()
        Me.txt_TSec = New System.Windows.Forms.TextBox()
        Me.txt_TMonth = New System.Windows.Forms.TextBox()
        Me.txt_TDay = New System.Windows.Forms.TextBox()
        Me.txt_THour = New System.Windows.Forms.TextBox()
        Me.txt_TMin = New System.Windows.Forms.TextBox()
        Me.txt_TYear = New System.Windows.Forms.TextBox()
        Me.txt_RSec = New System.Windows.Forms.TextBox()
        Me.txt_RDay = New System.Windows.Forms.TextBox()
        Me.txt_RMin = New System.Windows.Forms.TextBox()
        Me.txt_RHour = New System.Windows.Forms.TextBox()
        Me.txt_FSec = New System.Windows.Forms.TextBox()
        Me.txt_FMonth = New System.Windows.Forms.TextBox()
        Me.txt_FDay = New System.Windows.Forms.TextBox()
        Me.txt_FHour = New System.Windows.Forms.TextBox()
        Me.txt_FMin = New System.Windows.Forms.TextBox()
        Me.txt_FYear = New System.Windows.Forms.TextBox()
        Me.lbl_RDay = New System.Windows.Forms.Label()
        Me.lbl_RHour = New System.Windows.Forms.Label()
        Me.lbl_RMin = New System.Windows.Forms.Label()
        Me.lbl_RSec = New System.Windows.Forms.Label()
        Me.lbl_tFDay = New System.Windows.Forms.Label()
        Me.lbl_tFHour = New System.Windows.Forms.Label()
        Me.lbl_tFMin = New System.Windows.Forms.Label()
        Me.lbl_tFSec = New System.Windows.Forms.Label()
        Me.lbl_tTDay = New System.Windows.Forms.Label()
        Me.lbl_tTHour = New System.Windows.Forms.Label()
        Me.lbl_tTMin = New System.Windows.Forms.Label()
        Me.lbl_tTSec = New System.Windows.Forms.Label()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txt_tTSec)
        Me.Panel2.Controls.Add(Me.txt_tTDay)
        Me.Panel2.Controls.Add(Me.txt_tTMin)
        Me.Panel2.Controls.Add(Me.txt_tTHour)
        Me.Panel2.Controls.Add(Me.txt_tFSec)
        Me.Panel2.Controls.Add(Me.txt_tFDay)
        Me.Panel2.Controls.Add(Me.txt_tFMin)
        Me.Panel2.Controls.Add(Me.txt_tFHour)
        Me.Panel2.Controls.Add(Me.lbl_TDay)
        Me.Panel2.Controls.Add(Me.lbl_FDay)
        Me.Panel2.Controls.Add(Me.txt_TSec)
        Me.Panel2.Controls.Add(Me.txt_TMonth)
        Me.Panel2.Controls.Add(Me.txt_TDay)
        Me.Panel2.Controls.Add(Me.txt_THour)
        Me.Panel2.Controls.Add(Me.txt_TMin)
        Me.Panel2.Controls.Add(Me.txt_TYear)
        Me.Panel2.Controls.Add(Me.txt_RSec)
        Me.Panel2.Controls.Add(Me.txt_RDay)
        Me.Panel2.Controls.Add(Me.txt_RMin)
        Me.Panel2.Controls.Add(Me.txt_RHour)
        Me.Panel2.Controls.Add(Me.txt_FSec)
        Me.Panel2.Controls.Add(Me.txt_FMonth)
        Me.Panel2.Controls.Add(Me.txt_FDay)
        Me.Panel2.Controls.Add(Me.txt_FHour)
        Me.Panel2.Controls.Add(Me.txt_FMin)
        Me.Panel2.Controls.Add(Me.txt_FYear)
        Me.Panel2.Controls.Add(Me.lbl_RDay)
        Me.Panel2.Controls.Add(Me.lbl_RHour)
        Me.Panel2.Controls.Add(Me.lbl_RMin)
        Me.Panel2.Controls.Add(Me.lbl_RSec)
        Me.Panel2.Controls.Add(Me.lbl_tFDay)
        Me.Panel2.Controls.Add(Me.lbl_tFHour)
        Me.Panel2.Controls.Add(Me.lbl_tFMin)
        Me.Panel2.Controls.Add(Me.lbl_tFSec)
        Me.Panel2.Controls.Add(Me.lbl_tTDay)
        Me.Panel2.Controls.Add(Me.lbl_tTHour)
        Me.Panel2.Controls.Add(Me.lbl_tTMin)
        Me.Panel2.Controls.Add(Me.lbl_tTSec)
        Me.Panel2.Size = New System.Drawing.Size(240, 158)
        '
        'txt_tTSec
        '
        Me.txt_tTSec.Location = New System.Drawing.Point(177, 133)
        Me.txt_tTSec.Size = New System.Drawing.Size(40, 22)
        Me.txt_tTSec.Text = ""
        '
        'txt_tTDay
        '
        Me.txt_tTDay.Location = New System.Drawing.Point(12, 133)
        Me.txt_tTDay.MaxLength = 5
        Me.txt_tTDay.Size = New System.Drawing.Size(40, 22)
        Me.txt_tTDay.Text = ""
        '
        'txt_tTMin
        '
        Me.txt_tTMin.Location = New System.Drawing.Point(122, 133)
        Me.txt_tTMin.Size = New System.Drawing.Size(40, 22)
        Me.txt_tTMin.Text = ""
        '
        'txt_tTHour
        '
        Me.txt_tTHour.Location = New System.Drawing.Point(67, 133)
        Me.txt_tTHour.Size = New System.Drawing.Size(40, 22)
        Me.txt_tTHour.Text = ""
        '
        'txt_tFSec
        '
        Me.txt_tFSec.Location = New System.Drawing.Point(177, 45)
        Me.txt_tFSec.Size = New System.Drawing.Size(40, 22)
        Me.txt_tFSec.Text = ""
        '
        'txt_tFDay
        '
        Me.txt_tFDay.Location = New System.Drawing.Point(12, 45)
        Me.txt_tFDay.MaxLength = 5
        Me.txt_tFDay.Size = New System.Drawing.Size(40, 22)
        Me.txt_tFDay.Text = ""
        '
        'txt_tFMin
        '
        Me.txt_tFMin.Location = New System.Drawing.Point(122, 45)
        Me.txt_tFMin.Size = New System.Drawing.Size(40, 22)
        Me.txt_tFMin.Text = ""
        '
        'txt_tFHour
        '
        Me.txt_tFHour.Location = New System.Drawing.Point(67, 45)
        Me.txt_tFHour.Size = New System.Drawing.Size(40, 22)
        Me.txt_tFHour.Text = ""
        '
        'lbl_TDay
        '
        Me.lbl_TDay.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lbl_TDay.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_TDay.Location = New System.Drawing.Point(0, 135)
        Me.lbl_TDay.Size = New System.Drawing.Size(30, 20)
        Me.lbl_TDay.Text = "Lab"
        Me.lbl_TDay.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_FDay
        '
        Me.lbl_FDay.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lbl_FDay.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_FDay.Location = New System.Drawing.Point(0, 47)
        Me.lbl_FDay.Size = New System.Drawing.Size(30, 20)
        Me.lbl_FDay.Text = "Lab"
        Me.lbl_FDay.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txt_TSec
        '
        Me.txt_TSec.Location = New System.Drawing.Point(204, 133)
        Me.txt_TSec.MaxLength = 2
        Me.txt_TSec.Size = New System.Drawing.Size(20, 22)
        Me.txt_TSec.Text = ""
        '
        'txt_TMonth
        '
        Me.txt_TMonth.Location = New System.Drawing.Point(62, 133)
        Me.txt_TMonth.MaxLength = 2
        Me.txt_TMonth.Size = New System.Drawing.Size(20, 22)
        Me.txt_TMonth.Text = ""
        '
        'txt_TDay
        '
        Me.txt_TDay.Location = New System.Drawing.Point(30, 133)
        Me.txt_TDay.MaxLength = 2
        Me.txt_TDay.Size = New System.Drawing.Size(20, 22)
        Me.txt_TDay.Text = ""
        '
        'txt_THour
        '
        Me.txt_THour.Location = New System.Drawing.Point(138, 133)
        Me.txt_THour.MaxLength = 2
        Me.txt_THour.Size = New System.Drawing.Size(20, 22)
        Me.txt_THour.Text = ""
        '
        'txt_TMin
        '
        Me.txt_TMin.Location = New System.Drawing.Point(170, 133)
        Me.txt_TMin.MaxLength = 2
        Me.txt_TMin.Size = New System.Drawing.Size(20, 22)
        Me.txt_TMin.Text = ""
        '
        'txt_TYear
        '
        Me.txt_TYear.Location = New System.Drawing.Point(92, 133)
        Me.txt_TYear.MaxLength = 4
        Me.txt_TYear.Size = New System.Drawing.Size(34, 22)
        Me.txt_TYear.Text = ""
        '
        'txt_RSec
        '
        Me.txt_RSec.Location = New System.Drawing.Point(177, 89)
        Me.txt_RSec.Size = New System.Drawing.Size(40, 22)
        Me.txt_RSec.Text = ""
        '
        'txt_RDay
        '
        Me.txt_RDay.Location = New System.Drawing.Point(12, 89)
        Me.txt_RDay.MaxLength = 5
        Me.txt_RDay.Size = New System.Drawing.Size(40, 22)
        Me.txt_RDay.Text = ""
        '
        'txt_RMin
        '
        Me.txt_RMin.Location = New System.Drawing.Point(122, 89)
        Me.txt_RMin.Size = New System.Drawing.Size(40, 22)
        Me.txt_RMin.Text = ""
        '
        'txt_RHour
        '
        Me.txt_RHour.Location = New System.Drawing.Point(67, 89)
        Me.txt_RHour.Size = New System.Drawing.Size(40, 22)
        Me.txt_RHour.Text = ""
        '
        'txt_FSec
        '
        Me.txt_FSec.Location = New System.Drawing.Point(204, 45)
        Me.txt_FSec.MaxLength = 2
        Me.txt_FSec.Size = New System.Drawing.Size(20, 22)
        Me.txt_FSec.Text = ""
        '
        'txt_FMonth
        '
        Me.txt_FMonth.Location = New System.Drawing.Point(62, 45)
        Me.txt_FMonth.MaxLength = 2
        Me.txt_FMonth.Size = New System.Drawing.Size(20, 22)
        Me.txt_FMonth.Text = ""
        '
        'txt_FDay
        '
        Me.txt_FDay.Location = New System.Drawing.Point(30, 45)
        Me.txt_FDay.MaxLength = 2
        Me.txt_FDay.Size = New System.Drawing.Size(20, 22)
        Me.txt_FDay.Text = ""
        '
        'txt_FHour
        '
        Me.txt_FHour.Location = New System.Drawing.Point(138, 45)
        Me.txt_FHour.MaxLength = 2
        Me.txt_FHour.Size = New System.Drawing.Size(20, 22)
        Me.txt_FHour.Text = ""
        '
        'txt_FMin
        '
        Me.txt_FMin.Location = New System.Drawing.Point(170, 45)
        Me.txt_FMin.MaxLength = 2
        Me.txt_FMin.Size = New System.Drawing.Size(20, 22)
        Me.txt_FMin.Text = ""
        '
        'txt_FYear
        '
        Me.txt_FYear.Location = New System.Drawing.Point(92, 45)
        Me.txt_FYear.MaxLength = 4
        Me.txt_FYear.Size = New System.Drawing.Size(34, 22)
        Me.txt_FYear.Text = ""
        '
        'lbl_RDay
        '
        Me.lbl_RDay.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_RDay.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_RDay.Location = New System.Drawing.Point(52, 92)
        Me.lbl_RDay.Size = New System.Drawing.Size(15, 20)
        Me.lbl_RDay.Text = "D"
        '
        'lbl_RHour
        '
        Me.lbl_RHour.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_RHour.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_RHour.Location = New System.Drawing.Point(108, 92)
        Me.lbl_RHour.Size = New System.Drawing.Size(15, 20)
        Me.lbl_RHour.Text = "H"
        '
        'lbl_RMin
        '
        Me.lbl_RMin.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_RMin.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_RMin.Location = New System.Drawing.Point(162, 92)
        Me.lbl_RMin.Size = New System.Drawing.Size(15, 20)
        Me.lbl_RMin.Text = "M"
        '
        'lbl_RSec
        '
        Me.lbl_RSec.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_RSec.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_RSec.Location = New System.Drawing.Point(218, 92)
        Me.lbl_RSec.Size = New System.Drawing.Size(15, 20)
        Me.lbl_RSec.Text = "S"
        '
        'lbl_tFDay
        '
        Me.lbl_tFDay.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lbl_tFDay.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_tFDay.Location = New System.Drawing.Point(52, 48)
        Me.lbl_tFDay.Size = New System.Drawing.Size(15, 20)
        Me.lbl_tFDay.Text = "D"
        '
        'lbl_tFHour
        '
        Me.lbl_tFHour.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_tFHour.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lbl_tFHour.Location = New System.Drawing.Point(108, 48)
        Me.lbl_tFHour.Size = New System.Drawing.Size(15, 20)
        Me.lbl_tFHour.Text = "H"
        '
        'lbl_tFMin
        '
        Me.lbl_tFMin.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_tFMin.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_tFMin.Location = New System.Drawing.Point(162, 48)
        Me.lbl_tFMin.Size = New System.Drawing.Size(15, 20)
        Me.lbl_tFMin.Text = "M"
        '
        'lbl_tFSec
        '
        Me.lbl_tFSec.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_tFSec.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_tFSec.Location = New System.Drawing.Point(218, 48)
        Me.lbl_tFSec.Size = New System.Drawing.Size(15, 20)
        Me.lbl_tFSec.Text = "S"
        '
        'lbl_tTDay
        '
        Me.lbl_tTDay.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lbl_tTDay.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_tTDay.Location = New System.Drawing.Point(52, 136)
        Me.lbl_tTDay.Size = New System.Drawing.Size(15, 20)
        Me.lbl_tTDay.Text = "D"
        '
        'lbl_tTHour
        '
        Me.lbl_tTHour.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_tTHour.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lbl_tTHour.Location = New System.Drawing.Point(108, 136)
        Me.lbl_tTHour.Size = New System.Drawing.Size(15, 20)
        Me.lbl_tTHour.Text = "H"
        '
        'lbl_tTMin
        '
        Me.lbl_tTMin.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_tTMin.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_tTMin.Location = New System.Drawing.Point(162, 136)
        Me.lbl_tTMin.Size = New System.Drawing.Size(15, 20)
        Me.lbl_tTMin.Text = "M"
        '
        'lbl_tTSec
        '
        Me.lbl_tTSec.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_tTSec.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbl_tTSec.Location = New System.Drawing.Point(218, 136)
        Me.lbl_tTSec.Size = New System.Drawing.Size(15, 20)
        Me.lbl_tTSec.Text = "S"
        '
        'Date_Time
        '
        Me.Controls.Add(Me.Panel2)
        Me.Text = "MxCalc SE"

    End Sub

    Private Sub Date_Time_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Must run first, because the Category 10 branch indexes btn_Keypad.
        Create_Keypad()
        Create_Menu()

        If Curr_Skin = 0 Then
            apply_style(Color.FromArgb(82, 118, 135))
        ElseIf Curr_Skin = 1 Then
            apply_style(Color.FromArgb(128, 128, 128))
        End If

        ' And binds tighter than Or, so each test is one exact height/width pair. Any other size
        ' matches neither branch: Device_Type keeps its prior value and Load_Images is not called.
        If Me.Height = 294 And Me.Width = 240 Or Me.Height = 214 And Me.Width = 320 Then
            Me.WindowState = FormWindowState.Normal
            Device_Type = 1
            Load_Images()
        ElseIf (Me.Height = 240 And Me.Width = 240) Or (Me.Height = 240 And Me.Width = 214) Or (Me.Height = 214 And Me.Width = 240) Then
            Me.WindowState = FormWindowState.Maximized
            Device_Type = 2
            Load_Images()
        End If

        If Category = 10 Then
            btn_Keypad(15).Visible = False
            btn_Keypad(16).Visible = False
            btn_Keypad(17).Visible = True
            btn_Keypad(18).Visible = True

            Pref_DateTime = 1
            Dim str As String = clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "fdate")
            ' CDbl throws if the stored type is not numeric.
            If CDbl(clsXML.Read_XML("\MxCalcData.xml", "DATETIME", "type")) = 0 Then
                bool_Time = False
            Else
                bool_Time = True
            End If

            toggle_Datetime()

            Load_Data_DateTime()

        End If

        bool_Initialize = True

    End Sub

    Public Sub Load_Images()

        Try
            ' A square screen leaves bool_Ptrt unchanged; any exception here is swallowed.
            If Screen.PrimaryScreen.Bounds.Width > Screen.PrimaryScreen.Bounds.Height Then
                bool_Ptrt = False
                Set_Location_Solver_NumericPad()
            Else
                If Screen.PrimaryScreen.Bounds.Width < Screen.PrimaryScreen.Bounds.Height Then
                    bool_Ptrt = True
                    Set_Location_Solver_NumericPad()
                Else
                    Set_Location_Solver_NumericPad()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
