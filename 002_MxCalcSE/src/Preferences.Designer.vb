Partial Class Preferences
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlSkin As System.Windows.Forms.Panel
    Friend WithEvents rdoGreen As System.Windows.Forms.RadioButton
    Friend WithEvents rdoGray As System.Windows.Forms.RadioButton
    Friend WithEvents pnlSound As System.Windows.Forms.Panel
    Friend WithEvents rdoLoud As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSoft As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNone As System.Windows.Forms.RadioButton
    Friend WithEvents pnlDate As System.Windows.Forms.Panel
    Friend WithEvents rdoUS As System.Windows.Forms.RadioButton
    Friend WithEvents rdoEuropean As System.Windows.Forms.RadioButton
    Friend WithEvents nudDecP As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlSkin = New System.Windows.Forms.Panel
        Me.rdoGreen = New System.Windows.Forms.RadioButton
        Me.rdoGray = New System.Windows.Forms.RadioButton
        Me.pnlSound = New System.Windows.Forms.Panel
        Me.rdoLoud = New System.Windows.Forms.RadioButton
        Me.rdoSoft = New System.Windows.Forms.RadioButton
        Me.rdoNone = New System.Windows.Forms.RadioButton
        Me.pnlDate = New System.Windows.Forms.Panel
        Me.rdoUS = New System.Windows.Forms.RadioButton
        Me.rdoEuropean = New System.Windows.Forms.RadioButton
        Me.nudDecP = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(6, 8)
        Me.Label1.Size = New System.Drawing.Size(228, 16)
        Me.Label1.Text = "Skin"
        Me.pnlSkin.Controls.Add(Me.rdoGreen)
        Me.pnlSkin.Controls.Add(Me.rdoGray)
        Me.pnlSkin.Location = New System.Drawing.Point(6, 26)
        Me.pnlSkin.Size = New System.Drawing.Size(228, 22)
        Me.rdoGreen.Location = New System.Drawing.Point(0, 0)
        Me.rdoGreen.Size = New System.Drawing.Size(100, 20)
        Me.rdoGreen.Text = "Green"
        Me.rdoGray.Location = New System.Drawing.Point(110, 0)
        Me.rdoGray.Size = New System.Drawing.Size(100, 20)
        Me.rdoGray.Text = "Gray"
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(6, 56)
        Me.Label2.Size = New System.Drawing.Size(228, 16)
        Me.Label2.Text = "Key Sound"
        Me.pnlSound.Controls.Add(Me.rdoLoud)
        Me.pnlSound.Controls.Add(Me.rdoSoft)
        Me.pnlSound.Controls.Add(Me.rdoNone)
        Me.pnlSound.Location = New System.Drawing.Point(6, 74)
        Me.pnlSound.Size = New System.Drawing.Size(228, 22)
        Me.rdoLoud.Location = New System.Drawing.Point(0, 0)
        Me.rdoLoud.Size = New System.Drawing.Size(70, 20)
        Me.rdoLoud.Text = "Loud"
        Me.rdoSoft.Location = New System.Drawing.Point(76, 0)
        Me.rdoSoft.Size = New System.Drawing.Size(70, 20)
        Me.rdoSoft.Text = "Soft"
        Me.rdoNone.Location = New System.Drawing.Point(152, 0)
        Me.rdoNone.Size = New System.Drawing.Size(70, 20)
        Me.rdoNone.Text = "None"
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(6, 104)
        Me.Label3.Size = New System.Drawing.Size(228, 16)
        Me.Label3.Text = "Date Format"
        Me.pnlDate.Controls.Add(Me.rdoUS)
        Me.pnlDate.Controls.Add(Me.rdoEuropean)
        Me.pnlDate.Location = New System.Drawing.Point(6, 122)
        Me.pnlDate.Size = New System.Drawing.Size(228, 22)
        Me.rdoUS.Location = New System.Drawing.Point(0, 0)
        Me.rdoUS.Size = New System.Drawing.Size(100, 20)
        Me.rdoUS.Text = "US"
        Me.rdoEuropean.Location = New System.Drawing.Point(110, 0)
        Me.rdoEuropean.Size = New System.Drawing.Size(100, 20)
        Me.rdoEuropean.Text = "European"
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(6, 154)
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.Text = "Decimal Places"
        Me.nudDecP.Location = New System.Drawing.Point(134, 152)
        Me.nudDecP.Maximum = New Decimal(10)
        Me.nudDecP.Minimum = New Decimal(0)
        Me.nudDecP.Size = New System.Drawing.Size(60, 22)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.nudDecP)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.pnlDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pnlSound)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pnlSkin)
        Me.Controls.Add(Me.Label1)
        Me.MinimizeBox = False
        Me.Text = "Preferences"

    End Sub

End Class
