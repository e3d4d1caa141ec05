Option Strict Off
Option Explicit On
Partial Class frmmortgage
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtloanamount = New System.Windows.Forms.TextBox()
        Me.txtperiods = New System.Windows.Forms.TextBox()
        Me.txtescrow = New System.Windows.Forms.TextBox()
        Me.lblterm = New System.Windows.Forms.Label()
        Me.lblinterestrate = New System.Windows.Forms.Label()
        Me.lblextra = New System.Windows.Forms.Label()
        Me.txtterm = New System.Windows.Forms.TextBox()
        Me.txtrate = New System.Windows.Forms.TextBox()
        Me.txtextra = New System.Windows.Forms.TextBox()
        Me.lblsim = New System.Windows.Forms.Label()
        Me.txtsi = New System.Windows.Forms.TextBox()
        Me.mflgrid = New System.Windows.Forms.DataGrid()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Label1.Location = New System.Drawing.Point(0, 8)
        Label1.Size = New System.Drawing.Size(58, 20)
        Label1.Text = "Loan amt"
        Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Label2.Location = New System.Drawing.Point(0, 38)
        Label2.Size = New System.Drawing.Size(58, 20)
        Label2.Text = "Periods"
        Label3.Location = New System.Drawing.Point(0, 68)
        Label3.Size = New System.Drawing.Size(58, 20)
        Label3.Text = "Escrow"
        txtloanamount.Location = New System.Drawing.Point(62, 6)
        txtloanamount.Size = New System.Drawing.Size(70, 22)
        txtloanamount.Text = ""
        txtperiods.Location = New System.Drawing.Point(62, 36)
        txtperiods.Size = New System.Drawing.Size(70, 22)
        txtperiods.Text = ""
        txtescrow.Location = New System.Drawing.Point(62, 66)
        txtescrow.Size = New System.Drawing.Size(70, 22)
        txtescrow.Text = ""
        lblterm.Location = New System.Drawing.Point(138, 8)
        lblterm.Size = New System.Drawing.Size(38, 20)
        lblterm.Text = "Term"
        lblinterestrate.Location = New System.Drawing.Point(138, 38)
        lblinterestrate.Size = New System.Drawing.Size(38, 20)
        lblinterestrate.Text = "APR"
        lblextra.Location = New System.Drawing.Point(138, 68)
        lblextra.Size = New System.Drawing.Size(38, 20)
        lblextra.Text = "Princi"
        txtterm.Location = New System.Drawing.Point(180, 6)
        txtterm.Size = New System.Drawing.Size(60, 22)
        txtterm.Text = ""
        txtrate.Location = New System.Drawing.Point(180, 36)
        txtrate.Size = New System.Drawing.Size(60, 22)
        txtrate.Text = ""
        txtextra.Location = New System.Drawing.Point(180, 66)
        txtextra.Size = New System.Drawing.Size(60, 22)
        txtextra.Text = ""
        lblsim.Location = New System.Drawing.Point(0, 246)
        lblsim.Size = New System.Drawing.Size(58, 20)
        lblsim.Text = "Int Saved"
        txtsi.Location = New System.Drawing.Point(62, 244)
        txtsi.ReadOnly = True
        txtsi.Size = New System.Drawing.Size(178, 22)
        txtsi.Text = ""
        mflgrid.Location = New System.Drawing.Point(0, 2)
        mflgrid.Size = New System.Drawing.Size(240, 238)
        mflgrid.Text = "DataGrid1"
        MainMenu1.MenuItems.Add(MenuItem1)
        MainMenu1.MenuItems.Add(MenuItem2)
        MainMenu1.MenuItems.Add(MenuItem3)
        MenuItem1.Text = "Calculate |"
        MenuItem2.Text = "Clear |"
        MenuItem3.Text = "Back |"
        Me.Controls.Add(mflgrid)
        Me.Controls.Add(txtsi)
        Me.Controls.Add(lblsim)
        Me.Controls.Add(txtextra)
        Me.Controls.Add(txtrate)
        Me.Controls.Add(txtterm)
        Me.Controls.Add(lblextra)
        Me.Controls.Add(lblinterestrate)
        Me.Controls.Add(lblterm)
        Me.Controls.Add(txtescrow)
        Me.Controls.Add(txtperiods)
        Me.Controls.Add(txtloanamount)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Menu = MainMenu1
        Me.MinimizeBox = False
        Me.Text = "MxCalc SE"
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        MyBase.Dispose(Disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtloanamount As System.Windows.Forms.TextBox
    Friend WithEvents txtperiods As System.Windows.Forms.TextBox
    Friend WithEvents txtescrow As System.Windows.Forms.TextBox
    Friend WithEvents lblterm As System.Windows.Forms.Label
    Friend WithEvents lblinterestrate As System.Windows.Forms.Label
    Friend WithEvents lblextra As System.Windows.Forms.Label
    Friend WithEvents txtterm As System.Windows.Forms.TextBox
    Friend WithEvents txtrate As System.Windows.Forms.TextBox
    Friend WithEvents txtextra As System.Windows.Forms.TextBox
    Friend WithEvents lblsim As System.Windows.Forms.Label
    Friend WithEvents txtsi As System.Windows.Forms.TextBox
    Friend WithEvents mflgrid As System.Windows.Forms.DataGrid
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
#End Region
End Class
