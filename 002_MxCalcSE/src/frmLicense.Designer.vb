Partial Class frmLicense
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblEvalMessage As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtserial As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents cmdKey As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblEvalMessage = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtserial = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtKey = New System.Windows.Forms.TextBox
        Me.cmdKey = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.lblEvalMessage.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblEvalMessage.Location = New System.Drawing.Point(78, 28)
        Me.lblEvalMessage.Size = New System.Drawing.Size(218, 30)
        Me.lblEvalMessage.Text = " Evaluation version will expire 15 uses. Please register."
        Me.lblEvalMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label2.Location = New System.Drawing.Point(6, 60)
        Me.Label2.Size = New System.Drawing.Size(50, 20)
        Me.Label2.Text = "Serial"
        Me.txtserial.Location = New System.Drawing.Point(78, 64)
        Me.txtserial.Size = New System.Drawing.Size(182, 22)
        Me.txtserial.Text = ""
        Me.Label3.Location = New System.Drawing.Point(6, 88)
        Me.Label3.Size = New System.Drawing.Size(50, 20)
        Me.Label3.Text = "Key"
        Me.txtKey.Location = New System.Drawing.Point(78, 92)
        Me.txtKey.Size = New System.Drawing.Size(182, 22)
        Me.txtKey.Text = ""
        Me.cmdKey.Location = New System.Drawing.Point(78, 120)
        Me.cmdKey.Size = New System.Drawing.Size(182, 22)
        Me.cmdKey.Text = "Enter Key"
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Maroon
        Me.Label5.Location = New System.Drawing.Point(22, 152)
        Me.Label5.Size = New System.Drawing.Size(270, 18)
        Me.Label5.Text = "Developed by CYVELOR Technologies."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Panel5.BackColor = System.Drawing.Color.Teal
        Me.Panel5.Controls.Add(Me.Label1)
        Me.Panel5.Location = New System.Drawing.Point(78, 0)
        Me.Panel5.Size = New System.Drawing.Size(166, 22)
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label1.Location = New System.Drawing.Point(-2, 4)
        Me.Label1.Size = New System.Drawing.Size(182, 18)
        Me.Label1.Text = "MxCalc SE v 3.1.2"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(314, 189)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdKey)
        Me.Controls.Add(Me.txtKey)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtserial)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblevalmessage)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "MxCalc SE"

    End Sub

End Class
