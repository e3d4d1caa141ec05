' Declares part of a Windows Forms form class. It holds the control fields that the form's
' handlers reach through WithEvents and the private state shared by the rest of the class. It also
' imports a native call that reads the text caret position, and it defines the construction and
' disposal steps. Control fields start as Nothing and hold controls only once assigned. Fields
' declared with New get a fresh helper object per form instance, and every other state field
' starts at its type's default value.
Imports System.Xml
Imports System.IO
Imports System.Resources
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices
Imports Nini.Config

Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents makes each assignment detach Handles-clause handlers from the old control and
    ''' attach them to the new one, so replacing a control keeps its event wiring.
    ''' </summary>
    Friend WithEvents C1FlexGrid2 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Pic_TipTxt As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_Info As System.Windows.Forms.PictureBox
    Friend WithEvents txt_From As System.Windows.Forms.TextBox
    Friend WithEvents txt_To As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Property As System.Windows.Forms.Label
    Friend WithEvents lbl_From As System.Windows.Forms.Label
    Friend WithEvents lbl_To As System.Windows.Forms.Label
    Friend WithEvents lbl_Percent As System.Windows.Forms.Label
    Friend WithEvents lbl_Person As System.Windows.Forms.Label
    Friend WithEvents lbl_Size_To As System.Windows.Forms.Label
    Friend WithEvents cmb_Matrix As System.Windows.Forms.ComboBox
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Row_UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Column_UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_Row As System.Windows.Forms.Label
    Friend WithEvents lbl_Column As System.Windows.Forms.Label
    Friend WithEvents lbl_Header As System.Windows.Forms.Label
    Friend WithEvents btn_Close As System.Windows.Forms.Button
    Friend WithEvents C1FlexGrid3 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Pic_GridLeft As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_GridRight As System.Windows.Forms.PictureBox
    Friend WithEvents lst_Matrix As System.Windows.Forms.ListBox
    Friend WithEvents pnl_MatrixResult As System.Windows.Forms.Panel
    Friend WithEvents C1FlexGrid4 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Pic_Right As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_ResultSize As System.Windows.Forms.Label
    Friend WithEvents Pic_Bit As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_Answer As System.Windows.Forms.Label
    Friend WithEvents Pnl_Ans As System.Windows.Forms.Panel
    Friend WithEvents Pic_Mem As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents C1FlexGrid1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Pic_Tip As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_Dec As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_Angle As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Pic_Left As System.Windows.Forms.PictureBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents txt_Percent As System.Windows.Forms.TextBox
    Friend WithEvents Panel_Menu As System.Windows.Forms.Panel
    Friend WithEvents txt_Person As System.Windows.Forms.TextBox
    Friend WithEvents Panel_Unit As System.Windows.Forms.Panel
    Friend WithEvents Pnl_Tip As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lst_Prop As System.Windows.Forms.ListBox
    Friend WithEvents lst_From_To As System.Windows.Forms.ListBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_flexEdit As System.Windows.Forms.TextBox
    Friend WithEvents txtVal As System.Windows.Forms.TextBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PanelInput As System.Windows.Forms.Panel
    Friend WithEvents cbConstant As System.Windows.Forms.ListBox
    Friend WithEvents lstBack As System.Windows.Forms.ListBox
    Friend WithEvents PnlStatistics As System.Windows.Forms.Panel
    ''' <summary>
    ''' Class-level Dim fields are Private; when one As clause covers several names, all of them
    ''' take that type, so these three are Integer and start at 0.
    ''' </summary>
    Dim num_Input, Matrix_btnClicked, cur_pos As Integer
    Dim _Shift As Boolean
    Dim _clickK As Boolean
    Dim IsParsed As Boolean
    Dim mystats As stats
    Dim arrlst As New System.Collections.ArrayList
    Dim MyParser As New clsExpressionParser
    Dim func As New FuncClass
    ''' <summary>
    ''' The leading backslash roots this path at the device or drive root rather than the
    ''' application folder.
    ''' </summary>
    Dim path As String = "\DATA.txt"
    Dim bmp1 As Bitmap
    Dim int_Width, int_Height As Integer
    Dim pbtn() As PictureButton
    Dim Menubtn() As PictureButton
    Dim Unitbtn() As PictureButton
    Dim Tipbtn() As PictureButton
    Dim Statsbtn() As PictureButton
    Dim bool_Intialize, bool_LandScape, bool_Potrait As Boolean
    Dim bool_Menu As Boolean
    Dim bool_MenuPnl As Boolean
    Dim bool_Unit As Boolean
    Dim bool_Tip As Boolean
    Dim bool_Loaded As Boolean
    Dim bool_MatrixLoaded As Boolean
    Dim bool_flexStats As Boolean
    Dim str_UnitClicked As String
    Dim To_Fact As To_Unit
    ''' <summary>
    ''' An upper bound of 2 gives three elements, indices 0 to 2.
    ''' </summary>
    Dim Factor(2) As Double
    Dim Converted1 As Double
    Dim CmbMatrix As New Cmb_Matrix
    Dim parse_tip As New clsShowTipParser
    ''' <summary>
    ''' Both start at -1, below any zero-based index, so they match no real column or list position
    ''' until set.
    ''' </summary>
    Dim last_SelCol As Integer = -1
    Dim lst_Category As Int32 = -1
    Dim str_Tip, str_High As String
    Dim ds_Unit, ds_Prop As DataSet
    Dim row As DataRow
    Dim tab As DataTable
    Dim xmlReader As XmlTextReader
    Dim fsReadXml As FileStream
    Dim viewFrom, viewto, ViewProperty As DataView
    Dim arr_lst() As String
    Dim arr_From_To() As String
    Dim bool_lstFromToChanged As Boolean
    ''' <summary>
    ''' Only arr_Math carries parentheses, so it alone is declared as an Object array; arr_Stats,
    ''' arr_Fin, arr_Matrix and arr_BConv are single Object variables holding Nothing until
    ''' assigned.
    ''' </summary>
    Dim arr_Stats, arr_Fin, arr_Matrix, arr_BConv, arr_Math() As Object
    Dim curr_mem, txtchange As Integer
    Dim bool_set As Boolean
    Dim answer As String
    ''' <summary>
    ''' All three are DataSet references and stay Nothing until code assigns them.
    ''' </summary>
    Dim ds, ds1, ds2 As DataSet
    Dim strVal As String
    Dim ExpLen, counter As Integer
    Dim NoBrackets As Boolean
    Dim OpenBracketError As Boolean              'To check for number of open brackets if greater than the Closed
    Dim CloseBracketError As Boolean
    Dim OpenBracketsNo As Integer                'Indicates number of Open brackets
    Dim CloseBracketsNo As Integer               'Indicates number of Close brackets
    Dim strmem As String      'Used for memory purpose (Back/Ans)

    ''' <summary>
    ''' Binds GetCaretPos in coredll, the Windows CE system library; the native call writes the
    ''' caret's client coordinates into pt, whose two Int32 fields match the native POINT layout,
    ''' and returns False when it fails.
    ''' </summary>
    <DllImport("coredll", EntryPoint:="GetCaretPos")> _
    Public Shared Function GetCaretPos(ByRef pt As Point) As Boolean
    End Function

    ''' <summary>
    ''' Field initializers declared with New run after MyBase.New and before InitializeComponent, so
    ''' those helper objects already exist when InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Forwards to Form.Dispose, which, when disposing is True, also disposes the controls in the
    ''' form's Controls collection.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

End Class
