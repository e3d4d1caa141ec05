Partial Class frmloan
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtpay As System.Windows.Forms.TextBox
    Friend WithEvents txtint As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtprincipal As System.Windows.Forms.TextBox
    Friend WithEvents txtinterest As System.Windows.Forms.TextBox
    Friend WithEvents txtyears As System.Windows.Forms.TextBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtpay = New System.Windows.Forms.TextBox
        Me.txtint = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtprincipal = New System.Windows.Forms.TextBox
        Me.txtinterest = New System.Windows.Forms.TextBox
        Me.txtyears = New System.Windows.Forms.TextBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(2, 220)
        Me.Label4.Text = "Monthly Payment"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(2, 246)
        Me.Label5.Text = "Total Interest"
        '
        'txtpay
        '
        Me.txtpay.Location = New System.Drawing.Point(112, 218)
        Me.txtpay.ReadOnly = True
        Me.txtpay.Size = New System.Drawing.Size(128, 22)
        Me.txtpay.Text = ""
        '
        'txtint
        '
        Me.txtint.Location = New System.Drawing.Point(112, 244)
        Me.txtint.ReadOnly = True
        Me.txtint.Size = New System.Drawing.Size(128, 22)
        Me.txtint.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(2, 6)
        Me.Label6.Text = "Principal"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(2, 36)
        Me.Label7.Text = "Insterest Rate"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(2, 66)
        Me.Label8.Text = "No Of Years"
        '
        'txtprincipal
        '
        Me.txtprincipal.Location = New System.Drawing.Point(112, 4)
        Me.txtprincipal.Size = New System.Drawing.Size(126, 22)
        Me.txtprincipal.Text = ""
        '
        'txtinterest
        '
        Me.txtinterest.Location = New System.Drawing.Point(112, 34)
        Me.txtinterest.Size = New System.Drawing.Size(126, 22)
        Me.txtinterest.Text = ""
        '
        'txtyears
        '
        Me.txtyears.Location = New System.Drawing.Point(112, 64)
        Me.txtyears.Size = New System.Drawing.Size(126, 22)
        Me.txtyears.Text = ""
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem2)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem3)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "Calculate |"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "Clear |"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "Back |"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Controls.Add(Me.Label7)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.txtprincipal)
        Me.Panel3.Controls.Add(Me.txtinterest)
        Me.Panel3.Controls.Add(Me.txtyears)
        Me.Panel3.Size = New System.Drawing.Size(240, 92)
        '
        'DataGrid1
        '
        Me.DataGrid1.Size = New System.Drawing.Size(240, 216)
        Me.DataGrid1.Text = "DataGrid1"
        '
        'frmloan
        '
        Me.ClientSize = New System.Drawing.Size(240, 308)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.txtint)
        Me.Controls.Add(Me.txtpay)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "MxCalc SE"

    End Sub

End Class
