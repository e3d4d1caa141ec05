Imports C1.Win.C1FlexGrid
Imports Nini.Xml
Imports DotNetMatrix

Imports System.Windows.Forms.Clipboard

Imports System.Math
Imports System.Drawing.Text
Imports System.ComponentModel


Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MxCalcSE))
        Me.txtVal = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lbl_To = New System.Windows.Forms.Label()
        Me.lbl_From = New System.Windows.Forms.Label()
        Me.lbl_Property = New System.Windows.Forms.Label()
        Me.txt_To = New System.Windows.Forms.TextBox()
        Me.txt_From = New System.Windows.Forms.TextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.cbConstant = New System.Windows.Forms.ListBox()
        Me.lstBack = New System.Windows.Forms.ListBox()
        Me.PnlStatistics = New System.Windows.Forms.Panel()
        Me.PanelInput = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.lbl_Column = New System.Windows.Forms.Label()
        Me.lbl_Row = New System.Windows.Forms.Label()
        Me.Column_UpDown = New System.Windows.Forms.NumericUpDown()
        Me.Row_UpDown = New System.Windows.Forms.NumericUpDown()
        Me.cmb_Matrix = New System.Windows.Forms.ComboBox()
        Me.btn_Close = New System.Windows.Forms.Button()
        Me.lbl_Header = New System.Windows.Forms.Label()
        Me.lbl_Size_To = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.C1FlexGrid2 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Pic_GridLeft = New System.Windows.Forms.PictureBox()
        Me.Pic_GridRight = New System.Windows.Forms.PictureBox()
        Me.C1FlexGrid3 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.C1FlexGrid1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Pnl_Tip = New System.Windows.Forms.Panel()
        Me.lbl_Percent = New System.Windows.Forms.Label()
        Me.lbl_Person = New System.Windows.Forms.Label()
        Me.txt_Percent = New System.Windows.Forms.TextBox()
        Me.txt_Person = New System.Windows.Forms.TextBox()
        Me.Pic_Left = New System.Windows.Forms.PictureBox()
        Me.Pic_Right = New System.Windows.Forms.PictureBox()
        Me.Pic_Angle = New System.Windows.Forms.PictureBox()
        Me.Pic_Dec = New System.Windows.Forms.PictureBox()
        Me.ImageList2 = New System.Windows.Forms.ImageList()
        Me.Pic_TipTxt = New System.Windows.Forms.PictureBox()
        Me.Pic_Tip = New System.Windows.Forms.PictureBox()
        Me.Pic_Info = New System.Windows.Forms.PictureBox()
        Me.lst_Matrix = New System.Windows.Forms.ListBox()
        Me.pnl_MatrixResult = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lbl_ResultSize = New System.Windows.Forms.Label()
        Me.C1FlexGrid4 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Pic_Bit = New System.Windows.Forms.PictureBox()
        Me.lbl_Answer = New System.Windows.Forms.Label()
        Me.Pnl_Ans = New System.Windows.Forms.Panel()
        Me.Pic_Mem = New System.Windows.Forms.PictureBox()
        '
        'txtVal
        '
        Me.txtVal.Font = New System.Drawing.Font("Arial Narrow", 11.25!, System.Drawing.FontStyle.Bold)
        Me.txtVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtVal.Location = New System.Drawing.Point(2, 0)
        Me.txtVal.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtVal.Size = New System.Drawing.Size(235, 25)
        Me.txtVal.Text = ""
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.Panel3.Controls.Add(Me.lbl_To)
        Me.Panel3.Controls.Add(Me.lbl_From)
        Me.Panel3.Controls.Add(Me.lbl_Property)
        Me.Panel3.Controls.Add(Me.txt_To)
        Me.Panel3.Controls.Add(Me.txt_From)
        Me.Panel3.Location = New System.Drawing.Point(8, 2)
        Me.Panel3.Size = New System.Drawing.Size(240, 110)
        Me.Panel3.Visible = False
        '
        'lbl_To
        '
        Me.lbl_To.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lbl_To.ForeColor = System.Drawing.Color.Black
        Me.lbl_To.Location = New System.Drawing.Point(4, 64)
        Me.lbl_To.Size = New System.Drawing.Size(200, 14)
        Me.lbl_To.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_From
        '
        Me.lbl_From.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lbl_From.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_From.Location = New System.Drawing.Point(16, 24)
        Me.lbl_From.Size = New System.Drawing.Size(200, 14)
        Me.lbl_From.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_Property
        '
        Me.lbl_Property.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lbl_Property.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_Property.Location = New System.Drawing.Point(18, 0)
        Me.lbl_Property.Size = New System.Drawing.Size(200, 26)
        Me.lbl_Property.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txt_To
        '
        Me.txt_To.Location = New System.Drawing.Point(4, 78)
        Me.txt_To.Size = New System.Drawing.Size(200, 22)
        Me.txt_To.Text = ""
        '
        'txt_From
        '
        Me.txt_From.Location = New System.Drawing.Point(4, 42)
        Me.txt_From.Size = New System.Drawing.Size(200, 22)
        Me.txt_From.Text = ""
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.cbConstant)
        Me.Panel4.Location = New System.Drawing.Point(2, 122)
        Me.Panel4.Size = New System.Drawing.Size(236, 142)
        Me.Panel4.Visible = False
        '
        'cbConstant
        '
        Me.cbConstant.Items.Add("PI")
        Me.cbConstant.Items.Add("e")
        Me.cbConstant.Items.Add("Pythagoras Constant")
        Me.cbConstant.Items.Add("Eulers Constant")
        Me.cbConstant.Items.Add("Golden Ratio")
        Me.cbConstant.Items.Add("Boltzman Constant")
        Me.cbConstant.Items.Add("Avogadro Constant")
        Me.cbConstant.Items.Add("Planck Constant")
        Me.cbConstant.Items.Add("Atomic Mass")
        Me.cbConstant.Items.Add("Electron Mass")
        Me.cbConstant.Items.Add("Faraday Constant")
        Me.cbConstant.Size = New System.Drawing.Size(236, 142)
        '
        'lstBack
        '
        Me.lstBack.Location = New System.Drawing.Point(160, 178)
        Me.lstBack.Size = New System.Drawing.Size(22, 30)
        Me.lstBack.Visible = False
        '
        'PnlStatistics
        '
        Me.PnlStatistics.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.PnlStatistics.Controls.Add(Me.PanelInput)
        Me.PnlStatistics.Controls.Add(Me.C1FlexGrid2)
        Me.PnlStatistics.Controls.Add(Me.Pic_GridLeft)
        Me.PnlStatistics.Controls.Add(Me.Pic_GridRight)
        Me.PnlStatistics.Controls.Add(Me.C1FlexGrid3)
        Me.PnlStatistics.Controls.Add(Me.Label7)
        Me.PnlStatistics.Controls.Add(Me.Label6)
        Me.PnlStatistics.Controls.Add(Me.C1FlexGrid1)
        Me.PnlStatistics.Location = New System.Drawing.Point(0, 42)
        Me.PnlStatistics.Size = New System.Drawing.Size(240, 226)
        Me.PnlStatistics.Visible = False
        '
        'PanelInput
        '
        Me.PanelInput.BackColor = System.Drawing.Color.LightSteelBlue
        Me.PanelInput.Controls.Add(Me.btnCancel)
        Me.PanelInput.Controls.Add(Me.btnOk)
        Me.PanelInput.Controls.Add(Me.lbl_Column)
        Me.PanelInput.Controls.Add(Me.lbl_Row)
        Me.PanelInput.Controls.Add(Me.Column_UpDown)
        Me.PanelInput.Controls.Add(Me.Row_UpDown)
        Me.PanelInput.Controls.Add(Me.cmb_Matrix)
        Me.PanelInput.Controls.Add(Me.btn_Close)
        Me.PanelInput.Controls.Add(Me.lbl_Header)
        Me.PanelInput.Controls.Add(Me.lbl_Size_To)
        Me.PanelInput.Controls.Add(Me.TextBox1)
        Me.PanelInput.Location = New System.Drawing.Point(33, 79)
        Me.PanelInput.Size = New System.Drawing.Size(160, 103)
        Me.PanelInput.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(75, 75)
        Me.btnCancel.Size = New System.Drawing.Size(62, 20)
        Me.btnCancel.Text = "Cancel"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(6, 75)
        Me.btnOk.Size = New System.Drawing.Size(62, 20)
        Me.btnOk.Text = "OK"
        '
        'lbl_Column
        '
        Me.lbl_Column.Location = New System.Drawing.Point(57, 67)
        Me.lbl_Column.Size = New System.Drawing.Size(50, 12)
        Me.lbl_Column.Text = "Column"
        '
        'lbl_Row
        '
        Me.lbl_Row.Location = New System.Drawing.Point(6, 67)
        Me.lbl_Row.Size = New System.Drawing.Size(35, 12)
        Me.lbl_Row.Text = "Rows"
        '
        'Column_UpDown
        '
        Me.Column_UpDown.Location = New System.Drawing.Point(57, 81)
        Me.Column_UpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Column_UpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Column_UpDown.Size = New System.Drawing.Size(49, 20)
        Me.Column_UpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Row_UpDown
        '
        Me.Row_UpDown.Location = New System.Drawing.Point(6, 81)
        Me.Row_UpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Row_UpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Row_UpDown.Size = New System.Drawing.Size(49, 20)
        Me.Row_UpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cmb_Matrix
        '
        Me.cmb_Matrix.Location = New System.Drawing.Point(6, 43)
        Me.cmb_Matrix.Size = New System.Drawing.Size(132, 22)
        '
        'btn_Close
        '
        Me.btn_Close.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btn_Close.Location = New System.Drawing.Point(133, 3)
        Me.btn_Close.Size = New System.Drawing.Size(21, 19)
        Me.btn_Close.Text = "x"
        '
        'lbl_Header
        '
        Me.lbl_Header.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_Header.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lbl_Header.Location = New System.Drawing.Point(2, 1)
        Me.lbl_Header.Size = New System.Drawing.Size(155, 22)
        Me.lbl_Header.Text = "New Data"
        '
        'lbl_Size_To
        '
        Me.lbl_Size_To.Location = New System.Drawing.Point(6, 26)
        Me.lbl_Size_To.Size = New System.Drawing.Size(58, 15)
        Me.lbl_Size_To.Text = "Copy To :"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(42, 30)
        Me.TextBox1.Size = New System.Drawing.Size(38, 22)
        Me.TextBox1.Text = ""
        '
        'C1FlexGrid2
        '
        Me.C1FlexGrid2.Cols.Count = 2
        Me.C1FlexGrid2.Cols.Fixed = 0
        Me.C1FlexGrid2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.C1FlexGrid2.Location = New System.Drawing.Point(1, 119)
        Me.C1FlexGrid2.Rows.Count = 3
        Me.C1FlexGrid2.Rows.Fixed = 0
        Me.C1FlexGrid2.Size = New System.Drawing.Size(236, 120)
        Me.C1FlexGrid2.Styles.Alternate.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid2.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.C1FlexGrid2.Styles.EmptyArea.Border.Color = System.Drawing.SystemColors.AppWorkspace
        Me.C1FlexGrid2.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control
        Me.C1FlexGrid2.Styles.Fixed.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid2.Styles.Fixed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.C1FlexGrid2.Styles.Focus.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid2.Styles.Frozen.BackColor = System.Drawing.Color.Beige
        Me.C1FlexGrid2.Styles.Frozen.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid2.Styles.Highlight.BackColor = System.Drawing.SystemColors.Highlight
        Me.C1FlexGrid2.Styles.Highlight.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid2.Styles.Highlight.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid2.Styles.Normal.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid2.Styles.Search.BackColor = System.Drawing.SystemColors.Highlight
        Me.C1FlexGrid2.Styles.Search.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid2.Styles.Search.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid2.SupportInfo = "6ADLDogGRgZcAL4O3QejB0YATg5NB3sH1QCgDmAHzAdnAKoO1Qe6B40Amg5jB/UHbAB3DvYH"
        '
        'Pic_GridLeft
        '
        Me.Pic_GridLeft.Image = CType(resources.GetObject("Pic_GridLeft.Image"), System.Drawing.Image)
        Me.Pic_GridLeft.Location = New System.Drawing.Point(2, 99)
        Me.Pic_GridLeft.Size = New System.Drawing.Size(25, 19)
        '
        'Pic_GridRight
        '
        Me.Pic_GridRight.Image = CType(resources.GetObject("Pic_GridRight.Image"), System.Drawing.Image)
        Me.Pic_GridRight.Location = New System.Drawing.Point(212, 99)
        Me.Pic_GridRight.Size = New System.Drawing.Size(25, 19)
        '
        'C1FlexGrid3
        '
        Me.C1FlexGrid3.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.C1FlexGrid3.Cols.Count = 0
        Me.C1FlexGrid3.Cols.Fixed = 0
        Me.C1FlexGrid3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.C1FlexGrid3.Location = New System.Drawing.Point(29, 99)
        Me.C1FlexGrid3.Rows.Count = 1
        Me.C1FlexGrid3.Rows.Fixed = 0
        Me.C1FlexGrid3.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.C1FlexGrid3.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
        Me.C1FlexGrid3.ShowSort = False
        Me.C1FlexGrid3.Size = New System.Drawing.Size(181, 19)
        Me.C1FlexGrid3.Styles.EmptyArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.C1FlexGrid3.Styles.EmptyArea.Border.Color = System.Drawing.SystemColors.ControlDarkDark
        Me.C1FlexGrid3.Styles.Fixed.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.C1FlexGrid3.Styles.Fixed.Border.Color = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGrid3.Styles.Fixed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.C1FlexGrid3.Styles.Focus.BackColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.C1FlexGrid3.Styles.Focus.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid3.Styles.Focus.ForeColor = System.Drawing.Color.White
        Me.C1FlexGrid3.Styles.Focus.TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Raised
        Me.C1FlexGrid3.Styles.Frozen.BackColor = System.Drawing.Color.Beige
        Me.C1FlexGrid3.Styles.Highlight.BackColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.C1FlexGrid3.Styles.Highlight.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid3.Styles.Highlight.TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Raised
        Me.C1FlexGrid3.Styles.Search.BackColor = System.Drawing.SystemColors.Highlight
        Me.C1FlexGrid3.Styles.Search.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid3.SupportInfo = "5AHCC4wHTQBQAbcL2QaoAUoBRwtJBnAB2QGpC2QGxwFrAaML0QaxAYEBkwtnBv4BYAF+C/IG"
        Me.C1FlexGrid3.Visible = False
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Label7.Location = New System.Drawing.Point(76, 82)
        Me.Label7.Size = New System.Drawing.Size(150, 16)
        Me.Label7.Text = "Data"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(2, 82)
        Me.Label6.Size = New System.Drawing.Size(68, 16)
        '
        'C1FlexGrid1
        '
        Me.C1FlexGrid1.Cols.Count = 3
        Me.C1FlexGrid1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.C1FlexGrid1.Location = New System.Drawing.Point(1, 101)
        Me.C1FlexGrid1.Rows.Count = 8
        Me.C1FlexGrid1.Size = New System.Drawing.Size(236, 124)
        Me.C1FlexGrid1.Styles.Alternate.BackColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid1.Styles.Alternate.Border.Color = System.Drawing.Color.SteelBlue
        Me.C1FlexGrid1.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.C1FlexGrid1.Styles.EmptyArea.Border.Color = System.Drawing.SystemColors.ControlDarkDark
        Me.C1FlexGrid1.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control
        Me.C1FlexGrid1.Styles.Fixed.Border.Color = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGrid1.Styles.Fixed.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.C1FlexGrid1.Styles.Focus.BackColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid1.Styles.Focus.Border.Color = System.Drawing.Color.SteelBlue
        Me.C1FlexGrid1.Styles.Frozen.BackColor = System.Drawing.Color.Beige
        Me.C1FlexGrid1.Styles.Frozen.Border.Color = System.Drawing.Color.SteelBlue
        Me.C1FlexGrid1.Styles.Highlight.BackColor = System.Drawing.SystemColors.Highlight
        Me.C1FlexGrid1.Styles.Highlight.Border.Color = System.Drawing.Color.SteelBlue
        Me.C1FlexGrid1.Styles.Highlight.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid1.Styles.Normal.BackColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid1.Styles.Normal.Border.Color = System.Drawing.Color.SteelBlue
        Me.C1FlexGrid1.Styles.Search.BackColor = System.Drawing.SystemColors.Highlight
        Me.C1FlexGrid1.Styles.Search.Border.Color = System.Drawing.Color.SteelBlue
        Me.C1FlexGrid1.Styles.Search.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid1.SupportInfo = "6ADLDooHQgZcAL4O3wanB0YATg5PBn8H1QCgDmIGyAdnAKoO1wa+B40Amg5hBvEHbAB3DvQG"
        '
        'Pnl_Tip
        '
        Me.Pnl_Tip.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.Pnl_Tip.Controls.Add(Me.lbl_Percent)
        Me.Pnl_Tip.Controls.Add(Me.lbl_Person)
        Me.Pnl_Tip.Controls.Add(Me.txt_Percent)
        Me.Pnl_Tip.Controls.Add(Me.txt_Person)
        Me.Pnl_Tip.Location = New System.Drawing.Point(258, 14)
        Me.Pnl_Tip.Size = New System.Drawing.Size(240, 80)
        Me.Pnl_Tip.Visible = False
        '
        'lbl_Percent
        '
        Me.lbl_Percent.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_Percent.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lbl_Percent.Location = New System.Drawing.Point(6, 42)
        Me.lbl_Percent.Size = New System.Drawing.Size(82, 14)
        Me.lbl_Percent.Text = "Total/Person"
        '
        'lbl_Person
        '
        Me.lbl_Person.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_Person.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lbl_Person.Location = New System.Drawing.Point(6, 2)
        Me.lbl_Person.Size = New System.Drawing.Size(78, 14)
        Me.lbl_Person.Text = "Tip Amount"
        '
        'txt_Percent
        '
        Me.txt_Percent.Location = New System.Drawing.Point(6, 58)
        Me.txt_Percent.ReadOnly = True
        Me.txt_Percent.Size = New System.Drawing.Size(148, 22)
        Me.txt_Percent.Text = ""
        '
        'txt_Person
        '
        Me.txt_Person.Location = New System.Drawing.Point(6, 18)
        Me.txt_Person.ReadOnly = True
        Me.txt_Person.Size = New System.Drawing.Size(148, 22)
        Me.txt_Person.Text = ""
        '
        'Pic_Left
        '
        Me.Pic_Left.Location = New System.Drawing.Point(4, 26)
        Me.Pic_Left.Size = New System.Drawing.Size(22, 14)
        '
        'Pic_Right
        '
        Me.Pic_Right.Location = New System.Drawing.Point(214, 26)
        Me.Pic_Right.Size = New System.Drawing.Size(22, 14)
        '
        'Pic_Angle
        '
        Me.Pic_Angle.Location = New System.Drawing.Point(52, 26)
        Me.Pic_Angle.Size = New System.Drawing.Size(22, 14)
        '
        'Pic_Dec
        '
        Me.Pic_Dec.Location = New System.Drawing.Point(114, 26)
        Me.Pic_Dec.Size = New System.Drawing.Size(22, 14)
        '
        'ImageList2
        '
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource18"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource19"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource20"), System.Drawing.Image))
        Me.ImageList2.ImageSize = New System.Drawing.Size(22, 14)
        '
        'Pic_TipTxt
        '
        Me.Pic_TipTxt.Location = New System.Drawing.Point(28, 26)
        Me.Pic_TipTxt.Size = New System.Drawing.Size(184, 16)
        Me.Pic_TipTxt.Visible = False
        '
        'Pic_Tip
        '
        Me.Pic_Tip.Location = New System.Drawing.Point(146, 26)
        Me.Pic_Tip.Size = New System.Drawing.Size(22, 14)
        '
        'Pic_Info
        '
        Me.Pic_Info.Image = CType(resources.GetObject("Pic_Info.Image"), System.Drawing.Image)
        Me.Pic_Info.Location = New System.Drawing.Point(186, 26)
        Me.Pic_Info.Size = New System.Drawing.Size(27, 14)
        '
        'lst_Matrix
        '
        Me.lst_Matrix.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lst_Matrix.Location = New System.Drawing.Point(32, 66)
        Me.lst_Matrix.Size = New System.Drawing.Size(52, 135)
        Me.lst_Matrix.Visible = False
        '
        'pnl_MatrixResult
        '
        Me.pnl_MatrixResult.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.pnl_MatrixResult.Controls.Add(Me.Button1)
        Me.pnl_MatrixResult.Controls.Add(Me.lbl_ResultSize)
        Me.pnl_MatrixResult.Controls.Add(Me.C1FlexGrid4)
        Me.pnl_MatrixResult.Location = New System.Drawing.Point(246, 130)
        Me.pnl_MatrixResult.Size = New System.Drawing.Size(240, 135)
        Me.pnl_MatrixResult.Visible = False
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Button1.Location = New System.Drawing.Point(210, 2)
        Me.Button1.Size = New System.Drawing.Size(24, 18)
        Me.Button1.Text = "x"
        '
        'lbl_ResultSize
        '
        Me.lbl_ResultSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_ResultSize.Location = New System.Drawing.Point(2, 2)
        Me.lbl_ResultSize.Size = New System.Drawing.Size(236, 18)
        '
        'C1FlexGrid4
        '
        Me.C1FlexGrid4.Cols.Count = 2
        Me.C1FlexGrid4.Cols.Fixed = 0
        Me.C1FlexGrid4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.C1FlexGrid4.Location = New System.Drawing.Point(2, 22)
        Me.C1FlexGrid4.Rows.Count = 3
        Me.C1FlexGrid4.Rows.Fixed = 0
        Me.C1FlexGrid4.ScrollTrack = False
        Me.C1FlexGrid4.Size = New System.Drawing.Size(236, 110)
        Me.C1FlexGrid4.Styles.Alternate.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid4.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.C1FlexGrid4.Styles.EmptyArea.Border.Color = System.Drawing.SystemColors.AppWorkspace
        Me.C1FlexGrid4.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control
        Me.C1FlexGrid4.Styles.Fixed.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid4.Styles.Fixed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.C1FlexGrid4.Styles.Focus.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid4.Styles.Frozen.BackColor = System.Drawing.Color.Beige
        Me.C1FlexGrid4.Styles.Frozen.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid4.Styles.Highlight.BackColor = System.Drawing.SystemColors.Highlight
        Me.C1FlexGrid4.Styles.Highlight.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid4.Styles.Highlight.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid4.Styles.Normal.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid4.Styles.Search.BackColor = System.Drawing.SystemColors.Highlight
        Me.C1FlexGrid4.Styles.Search.Border.Color = System.Drawing.SystemColors.Desktop
        Me.C1FlexGrid4.Styles.Search.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid4.SupportInfo = "6wDLDokAQAdfAL4O3AGlBkUATg5MAX0G1gCgDmEBygZkAKoO1AG8Bo4Amg5iAfMGbwB3DvcB"
        '
        'Pic_Bit
        '
        Me.Pic_Bit.Location = New System.Drawing.Point(82, 26)
        Me.Pic_Bit.Size = New System.Drawing.Size(22, 14)
        '
        'lbl_Answer
        '
        Me.lbl_Answer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lbl_Answer.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lbl_Answer.Size = New System.Drawing.Size(230, 16)
        Me.lbl_Answer.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Pnl_Ans
        '
        Me.Pnl_Ans.Controls.Add(Me.lbl_Answer)
        Me.Pnl_Ans.Location = New System.Drawing.Point(4, 24)
        Me.Pnl_Ans.Size = New System.Drawing.Size(230, 16)
        Me.Pnl_Ans.Visible = False
        '
        'Pic_Mem
        '
        Me.Pic_Mem.Location = New System.Drawing.Point(28, 26)
        Me.Pic_Mem.Size = New System.Drawing.Size(22, 14)
        '
        'MxCalcSE
        '
        Me.ClientSize = New System.Drawing.Size(510, 270)
        Me.Controls.Add(Me.lst_Matrix)
        Me.Controls.Add(Me.Pnl_Ans)
        Me.Controls.Add(Me.Pic_TipTxt)
        Me.Controls.Add(Me.Pic_Mem)
        Me.Controls.Add(Me.Pic_Bit)
        Me.Controls.Add(Me.pnl_MatrixResult)
        Me.Controls.Add(Me.Pic_Info)
        Me.Controls.Add(Me.Pic_Tip)
        Me.Controls.Add(Me.Pic_Dec)
        Me.Controls.Add(Me.Pic_Angle)
        Me.Controls.Add(Me.Pic_Right)
        Me.Controls.Add(Me.Pic_Left)
        Me.Controls.Add(Me.Pnl_Tip)
        Me.Controls.Add(Me.PnlStatistics)
        Me.Controls.Add(Me.lstBack)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Text = "MxCalc SE"

    End Sub

End Class
