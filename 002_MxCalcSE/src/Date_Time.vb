' A Windows Forms form: this part declares its event-bound text boxes, labels and panels, plus
' form-wide state such as two button arrays, size values, flags and one cls_Date object. The
' constructor calls InitializeComponent, and Dispose passes straight to the base Form.
Partial Public Class Date_Time
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new control to one
    ''' of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txt_tTSec As System.Windows.Forms.TextBox
    Friend WithEvents txt_tTDay As System.Windows.Forms.TextBox
    Friend WithEvents txt_tTMin As System.Windows.Forms.TextBox
    Friend WithEvents txt_tTHour As System.Windows.Forms.TextBox
    Friend WithEvents txt_tFSec As System.Windows.Forms.TextBox
    Friend WithEvents txt_tFDay As System.Windows.Forms.TextBox
    Friend WithEvents txt_tFMin As System.Windows.Forms.TextBox
    Friend WithEvents txt_tFHour As System.Windows.Forms.TextBox
    Friend WithEvents lbl_TDay As System.Windows.Forms.Label
    Friend WithEvents lbl_FDay As System.Windows.Forms.Label
    Friend WithEvents txt_TSec As System.Windows.Forms.TextBox
    Friend WithEvents txt_TMonth As System.Windows.Forms.TextBox
    Friend WithEvents txt_TDay As System.Windows.Forms.TextBox
    Friend WithEvents txt_THour As System.Windows.Forms.TextBox
    Friend WithEvents txt_TMin As System.Windows.Forms.TextBox
    Friend WithEvents txt_TYear As System.Windows.Forms.TextBox
    Friend WithEvents txt_RSec As System.Windows.Forms.TextBox
    Friend WithEvents txt_RDay As System.Windows.Forms.TextBox
    Friend WithEvents txt_RMin As System.Windows.Forms.TextBox
    Friend WithEvents txt_RHour As System.Windows.Forms.TextBox
    Friend WithEvents txt_FSec As System.Windows.Forms.TextBox
    Friend WithEvents txt_FMonth As System.Windows.Forms.TextBox
    Friend WithEvents txt_FDay As System.Windows.Forms.TextBox
    Friend WithEvents txt_FHour As System.Windows.Forms.TextBox
    Friend WithEvents txt_FMin As System.Windows.Forms.TextBox
    Friend WithEvents txt_FYear As System.Windows.Forms.TextBox
    Friend WithEvents lbl_RDay As System.Windows.Forms.Label
    Friend WithEvents lbl_RHour As System.Windows.Forms.Label
    Friend WithEvents lbl_RMin As System.Windows.Forms.Label
    Friend WithEvents lbl_RSec As System.Windows.Forms.Label
    Friend WithEvents lbl_tFDay As System.Windows.Forms.Label
    Friend WithEvents lbl_tFHour As System.Windows.Forms.Label
    Friend WithEvents lbl_tFMin As System.Windows.Forms.Label
    Friend WithEvents lbl_tFSec As System.Windows.Forms.Label
    Friend WithEvents lbl_tTDay As System.Windows.Forms.Label
    Friend WithEvents lbl_tTHour As System.Windows.Forms.Label
    Friend WithEvents lbl_tTMin As System.Windows.Forms.Label
    Friend WithEvents lbl_tTSec As System.Windows.Forms.Label
    Friend WithEvents Panel_Menu As System.Windows.Forms.Panel

    ''' <summary>
    ''' At class level Dim makes these fields Private, so code outside this form cannot reach them.
    ''' </summary>
    Dim arr_temp() As String
    Dim int_width As Integer, int_height As Integer
    Dim i As Integer
    ''' <summary>
    ''' These arrays have no size, so they stay Nothing until they are assigned or ReDim'd, and
    ''' indexing them before that throws.
    ''' </summary>
    Dim btn_Keypad() As PictureButton
    Dim Menubtn() As PictureButton
    ''' <summary>
    ''' Boolean fields start as False.
    ''' </summary>
    Dim bool_Initialize As Boolean, bool_Menu As Boolean, bool_Time As Boolean
    ''' <summary>
    ''' Field initializers run before the body of Sub New, so this object already exists when
    ''' InitializeComponent runs.
    ''' </summary>
    Private _Date As New cls_Date
    Dim bool_close As Boolean

    Public Sub New()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' The disposing flag is passed on so the base Form still releases its own resources.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

End Class
