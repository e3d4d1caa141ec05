' Implements the matrix pages of the calculator form: named matrices kept in the Matrix1 array, a
' name strip (C1FlexGrid3, one column per matrix in row 0), an editing grid (C1FlexGrid2) and a
' floating text box that edits one cell at a time. Selecting a name column raises SelChange, which
' loads that matrix into the editing grid; Display_Matrix_Grid first calls Save_LastMatrix to
' write the grid back into the matrix at last_SelCol. Resize, copy and delete find matrices by
' name, then move the name-strip selection so the display refreshes. Matrix_btnClicked holds the
' current operation and is set back to New_Matrix afterwards.
Option Strict Off
Imports DotNetMatrix
Imports System.Data
Imports System.Data.OleDb
Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form
#Region " Matrix "
    ''' <summary>
    ''' Values stored in Matrix_btnClicked. New_Matrix is the resting mode. Resize_matrix and
    ''' Delete_matrix stop Display_Matrix_Grid from saving the grid, and
    ''' cmb_Matrix_SelectedIndexChanged reads the mode to fill the size spinners.
    ''' </summary>
    Enum Matrix_Operation
        New_Matrix = 0
        Copy_Matrix = 1
        Resize_matrix = 2
        Delete_matrix = 3
    End Enum
#Region " GUI "
#Region "Fields"
#End Region

#Region "Methods"
    Public Sub _ResizeMatrix()
        ' Saves the edits on screen first, so the resize starts from the current cell values.
        Save_LastMatrix()
        Dim mat As Drawing.Point
        Const mat_min As Integer = 0
        Dim mat_max, ii As Integer
        mat_max = Matrix1.GetUpperBound(0)
        For ii = mat_min To mat_max
            If Matrix1(ii) IsNot Nothing AndAlso Matrix1(ii).Matrix_Name = cmb_Matrix.Text Then
                ' CmbMatrix stores row and column counts. Matrix_size and the array bounds use
                ' upper bounds, hence the minus one, e.g. a 3x4 matrix becomes (2,3).
                mat = CmbMatrix.Item(cmb_Matrix.Text)
                mat.X = mat.X - 1
                mat.Y = mat.Y - 1
                Matrix1(ii).Matrix_size = mat
                Dim New_Mat(mat.X, mat.Y) As Double
                Dim old_mat(,) As Double
                old_mat = Matrix1(ii).Create_NewMatrix

                Dim maxrow, maxcolumn, size_c, size_r As Integer
                ' Copies only the overlap of the old and new shapes. From bounds (2,2) to (1,3),
                ' maxrow = 1 and maxcolumn = 2, so row 2 is dropped and new column 3 stays 0.
                If old_mat.GetUpperBound(0) < New_Mat.GetUpperBound(0) Then
                    maxrow = old_mat.GetUpperBound(0)
                Else
                    maxrow = New_Mat.GetUpperBound(0)
                End If

                If old_mat.GetUpperBound(1) < New_Mat.GetUpperBound(1) Then
                    maxcolumn = old_mat.GetUpperBound(1)
                Else
                    maxcolumn = New_Mat.GetUpperBound(1)
                End If
                For size_r = 0 To maxrow
                    For size_c = 0 To maxcolumn
                        New_Mat(size_r, size_c) = old_mat(size_r, size_c)
                    Next
                Next
                Matrix1(ii).Create_NewMatrix = New_Mat
                ' If the resized matrix is already shown, it is redrawn directly. Otherwise its
                ' name column is selected, and SelChange displays it.
                If cmb_Matrix.Text = C1FlexGrid3(0, C1FlexGrid3.ColSel) Then
                    Display_Matrix_Grid(Matrix1(ii).Create_NewMatrix, mat.X + 1, mat.Y + 1)
                Else
                    Dim index_tofind As Integer
                    For index_tofind = 0 To C1FlexGrid3.Cols.Count - 1
                        If C1FlexGrid3(0, index_tofind) = cmb_Matrix.Text Then Exit For
                    Next
                    C1FlexGrid3.Select(0, index_tofind)
                End If
                ' Only the first matrix with a matching name is resized.
                Exit For
            End If
        Next
        Matrix_btnClicked = Matrix_Operation.New_Matrix
    End Sub
    Public Sub _CopyMatrix()
        'create new index in array Matrix1
        Dim mat As Drawing.Point
        ' Check_EmptyMatrix reuses a slot freed by a delete, or grows the array by one.
        Dim index As Integer = Check_EmptyMatrix()
        Matrix1(index).Matrix_Name = cmb_Matrix.Text
        'copy the old matrix to the new index
        mat = CmbMatrix.Item(C1FlexGrid3(0, C1FlexGrid3.ColSel))
        mat.X = mat.X - 1
        mat.Y = mat.Y - 1
        Matrix1(index).Matrix_size = mat
        Matrix1(index).Create_NewMatrix = get_matrix_byname(C1FlexGrid3(0, C1FlexGrid3.ColSel))

        'add the new matrix to the flex
        C1FlexGrid3.Cols.Count += 1
        C1FlexGrid3(0, C1FlexGrid3.Cols.Count - 1) = cmb_Matrix.Text
        C1FlexGrid3.AutoSizeCol(C1FlexGrid3.Cols.Count - 1)

        ' Selecting the new last column raises SelChange, which saves the previous matrix and
        ' shows the copy.
        C1FlexGrid3.Select(0, C1FlexGrid3.Cols.Count - 1) 'select the last elemet to display the selcange
    End Sub
    Public Sub _DeleteMatrix()
        Dim index_select, ii As Integer
        Dim matsize As New Drawing.Point
        Try
            ' With the name strip focused this deletes a matrix. Otherwise it works as backspace
            ' in the cell editor.
            If C1FlexGrid3.Focused Then
                ' Style 1 gives OK and Cancel buttons, and Cancel aborts before anything is
                ' changed.
                If MsgBox("Do you want to delete matrix " & C1FlexGrid3(0, C1FlexGrid3.ColSel), 1, "Delete Confirm") = MsgBoxResult.Cancel Then Return
                If C1FlexGrid3.Cols.Count = 0 Then
                    MsgBox("No Matrix Available For Deleting")
                    last_SelCol = -1
                    Return
                End If
                If C1FlexGrid3.Cols.Count = 1 Then last_SelCol = -1
                matsize.Offset(0, 0)
                index_select = C1FlexGrid3.ColSel
                ' The name's stored size is set to (0,0) instead of being removed from CmbMatrix.
                CmbMatrix.Item(C1FlexGrid3(0, index_select)) = matsize

                Const mat_min As Integer = 0
                Dim mat_max As Integer = Matrix1.GetUpperBound(0)
                For ii = mat_min To mat_max
                    If Matrix1(ii) Is Nothing Then
                        GoTo ee
                    End If
                    If Matrix1(ii).Matrix_Name = C1FlexGrid3(0, index_select) Then
                        ' The slot is set to Nothing, so Check_EmptyMatrix can reuse it later.
                        Matrix1(ii) = Nothing
                        Exit For
                    End If
ee:
                Next
                ' The selection moves to a neighbour before the column is removed, so SelChange
                ' shows that matrix. Its save step finds no match, because the deleted slot is
                ' already Nothing. Removing the only column clears the editing grid instead.
                If index_select = C1FlexGrid3.Cols.Count - 1 Then
                    If index_select > 0 Then
                        C1FlexGrid3.Select(0, index_select - 1)
                    Else
                        C1FlexGrid2.Clear()
                    End If
                Else
                    C1FlexGrid3.Select(0, index_select + 1)
                End If
                C1FlexGrid3.Cols.Remove(index_select)
                ' The neighbour shown on the right moves one column left with the removal.
                If last_SelCol > index_select Then last_SelCol = last_SelCol - 1
                Matrix_btnClicked = Matrix_Operation.New_Matrix
                txt_flexEdit_Focus()
            Else
                ' Only data cells are edited; row 0 and column 0 hold the indices.
                If C1FlexGrid2.ColSel > 0 And C1FlexGrid2.RowSel > 0 Then
                    ' Removes the character before the caret. If the caret is at 0, it removes the
                    ' first character.
                    If txt_flexEdit.SelectionStart > 0 Then
                        txt_flexEdit.Select(txt_flexEdit.SelectionStart - 1, 1)
                        txt_flexEdit.SelectedText = ""
                    ElseIf txt_flexEdit.Text.Length > 0 Then
                        txt_flexEdit.Select(txt_flexEdit.SelectionStart, 1)
                        txt_flexEdit.SelectedText = ""
                    End If
                    ' An emptied cell is refilled with "0", so it never stays blank.
                    If txt_flexEdit.Text.Length = 0 Then txt_flexEdit.SelectedText = "0"
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the index of a new _Matrix slot. It takes the first Nothing entry, or appends one at
    ''' the end. When Matrix1 does not exist yet, it creates a one-slot array and returns 0.
    ''' </summary>
    Private Function Check_EmptyMatrix() As Integer
        Dim last_empty_index As Integer
        If Matrix1 Is Nothing Then
            ReDim Preserve Matrix1(0)
            Matrix1(0) = New _Matrix
            Return last_empty_index
        End If
        For last_empty_index = 0 To Matrix1.GetUpperBound(0)
            If Matrix1(last_empty_index) Is Nothing Then
                Matrix1(last_empty_index) = New _Matrix
                Return last_empty_index
            End If
        Next
        ReDim Preserve Matrix1(Matrix1.GetUpperBound(0) + 1)
        Matrix1(Matrix1.GetUpperBound(0)) = New _Matrix
        Return Matrix1.GetUpperBound(0)
    End Function
    ''' <summary>
    ''' row and column are counts, not upper bounds. The grid gets one extra header row and column,
    ''' which are numbered from 1. For example, a 2x3 array makes a 3x4 grid.
    ''' </summary>
    Private Function Display_Matrix_Grid(ByVal arr(,) As Double, ByVal row As Integer, ByVal column As Integer)
        ' In resize and delete mode the grid is not written back. The resize already saved it
        ' before rebuilding the array, and a deleted matrix has no slot left to save into.
        If Matrix_btnClicked <> Matrix_Operation.Resize_matrix And Matrix_btnClicked <> Matrix_Operation.Delete_matrix Then
            If last_SelCol >= 0 Then Save_LastMatrix()
        End If
        C1FlexGrid2.Cols.Count = column + 1
        C1FlexGrid2.Rows.Count = row + 1
        Dim ii, jj As Integer
        For ii = 1 To row
            For jj = 1 To column
                C1FlexGrid2(0, jj) = jj
                C1FlexGrid2(ii, jj) = arr(ii - 1, jj - 1)
            Next
            C1FlexGrid2(ii, 0) = ii
        Next
        Apply_Style_GridMatrix()
        ' Records which name column is now shown, so the next Save_LastMatrix writes into the
        ' right matrix.
        last_SelCol = C1FlexGrid3.ColSel
    End Function
    ''' <summary>
    ''' Same layout as Display_Matrix_Grid but on the result grid. Values are rounded to DecP
    ''' decimals, and no save step is done.
    ''' </summary>
    Private Function Display_ResultMatrix(ByVal arr(,) As Double, ByVal row As Integer, ByVal column As Integer)
        C1FlexGrid4.Cols.Count = column + 1
        C1FlexGrid4.Rows.Count = row + 1
        Dim ii, jj As Integer
        For ii = 1 To row
            For jj = 1 To column
                C1FlexGrid4(0, jj) = jj
                C1FlexGrid4(ii, jj) = Math.Round(arr(ii - 1, jj - 1), DecP)
            Next
            C1FlexGrid4(ii, 0) = ii
        Next
    End Function
    ''' <summary>
    ''' Copies the editing grid back into the matrix named at column last_SelCol. Grid cell (r+1,
    ''' c+1) goes to element (r, c), and Matrix_size sets how many cells are read. Any exception is
    ''' swallowed, for example when last_SelCol is -1 or Matrix1 does not exist yet.
    ''' </summary>
    Public Sub Save_LastMatrix()
        Dim mat As Drawing.Point
        Try
            Dim mat_min, mat_max, ii As Integer
            mat_max = Matrix1.GetUpperBound(0)
            For ii = mat_min To mat_max
                If Matrix1(ii) Is Nothing Then
                    GoTo ee
                End If
                If Matrix1(ii).Matrix_Name = C1FlexGrid3(0, last_SelCol) Then
                    Dim arr(Matrix1(ii).Matrix_size.X, Matrix1(ii).Matrix_size.Y) As Double
                    Dim size_c, size_r As Integer
                    For size_r = 0 To Matrix1(ii).Matrix_size.X
                        For size_c = 0 To Matrix1(ii).Matrix_size.Y
                            arr(size_r, size_c) = C1FlexGrid2(size_r + 1, size_c + 1)
                        Next
                    Next
                    Matrix1(ii).Create_NewMatrix = arr
                End If
ee:
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the popup list of created matrices. Choosing an entry inserts its name into the
    ''' expression box.
    ''' </summary>
    Private Sub _Show_Matrix_Created()
        ' Kept False while the list is filled, so the SelectedIndexChanged raised by binding does
        ' not insert a name.
        bool_MatrixLoaded = False
        If C1FlexGrid3.Cols.Count = 0 And Result_Matrix Is Nothing Then
            MsgBox("No Matrix Available")
            txtVal.Focus()
            Return
        End If
        If Not (lst_Matrix.Visible) Then
            ' The list position depends on the layout: portrait or device type 2, the statistics
            ' panel, or the default.
            If bool_Ptrt Or Device_Type = 2 Then
                lst_Matrix.Top = 66
                lst_Matrix.Left = 32
            Else
                If PnlStatistics.Visible = True Then
                    lst_Matrix.Top = 67
                    lst_Matrix.Left = 43
                Else
                    lst_Matrix.Top = 75
                    lst_Matrix.Left = 239
                End If
            End If
            lst_Matrix.Visible = True
            lst_Matrix.BringToFront()
            lst_Matrix.DataSource = CmbMatrix.CmbPopulate_Created_Matrix
            bool_MatrixLoaded = True
            ' The list grows 19 pixels per item plus 2, e.g. 5 items give 97. From 8 items on, the
            ' height is fixed at 135.
            If lst_Matrix.Items.Count < 8 Then
                lst_Matrix.Height = (19 * lst_Matrix.Items.Count) + 2
            Else
                lst_Matrix.Height = 135
            End If
        Else
            lst_Matrix.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Returns the array of the first matrix with this name. If no name matches, the function ends
    ''' without a Return and gives Nothing.
    ''' </summary>
    Public Function get_matrix_byname(ByVal name As String) As Double(,)
        Dim ii As Integer
        For ii = 0 To Matrix1.GetUpperBound(0)
            If Matrix1(ii) Is Nothing Then
                GoTo ee
            End If
            If Matrix1(ii).Matrix_Name = name Then
                Return Matrix1(ii).Create_NewMatrix
            End If
ee:
        Next
    End Function
#End Region
#Region "Events"
    Private Sub cmb_Matrix_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Matrix.SelectedIndexChanged
        Dim matsize As Drawing.Point
        ' For a new matrix the spinners start at 1x1. For a resize they show the stored row and
        ' column counts of the chosen name.
        Select Case Matrix_btnClicked
            Case Matrix_Operation.New_Matrix 'new
                Row_UpDown.Value = 1
                Column_UpDown.Value = 1
            Case Matrix_Operation.Resize_matrix 'edit
                matsize = CmbMatrix.Item(cmb_Matrix.Text)
                Row_UpDown.Value = matsize.X
                Column_UpDown.Value = matsize.Y
        End Select
    End Sub
    Private Sub C1FlexGrid3_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGrid3.SelChange
        ' Ignored until the form is initialised, since the grids and Matrix1 may not be ready.
        If Not bool_Intialize Then Exit Sub
        If C1FlexGrid3.Cols.Count > 0 Then
            Dim mat_min, mat_max, ii As Integer
            mat_max = Matrix1.GetUpperBound(0)
            For ii = mat_min To mat_max
                If Matrix1(ii) Is Nothing Then
                    GoTo ee 'Continue For
                End If
                If Matrix1(ii).Matrix_Name = C1FlexGrid3(0, C1FlexGrid3.ColSel) Then
                    ' Matrix_size holds upper bounds, so one is added to pass counts. Bounds (2,3)
                    ' display as "Size = 3x4".
                    Display_Matrix_Grid(Matrix1(ii).Create_NewMatrix, Matrix1(ii).Matrix_size.X + 1, Matrix1(ii).Matrix_size.Y + 1)
                    Label7.Text = "Size = " & Matrix1(ii).Matrix_size.X + 1 & "x" & Matrix1(ii).Matrix_size.Y + 1
                    txt_flexEdit_Focus()
                    Return
                End If
ee:
            Next
        Else
            Label7.Text = "No Matrix"
            txt_flexEdit.Text = ""
            txt_flexEdit.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Moves the selection one matrix left. It stops at the first column, and the SelChange it
    ''' raises displays that matrix.
    ''' </summary>
    Private Sub Pic_GridLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_GridLeft.Click
        If C1FlexGrid3.ColSel > 0 Then
            C1FlexGrid3.Select(0, C1FlexGrid3.ColSel - 1)
            C1FlexGrid3.Refresh()
            txt_flexEdit_Focus()
        End If
    End Sub
    ''' <summary>
    ''' Moves the selection one matrix right. It stops at the last column.
    ''' </summary>
    Private Sub Pic_GridRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_GridRight.Click
        If C1FlexGrid3.ColSel < C1FlexGrid3.Cols.Count - 1 Then
            C1FlexGrid3.Select(0, C1FlexGrid3.ColSel + 1)
            C1FlexGrid3.Refresh()
            txt_flexEdit_Focus()
        End If
    End Sub
    Private Sub lst_Matrix_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Matrix.SelectedIndexChanged
        ' Only reacts after the list was filled by _Show_Matrix_Created. The chosen name is
        ' inserted in brackets at the caret of txtVal, and the list is then hidden.
        If bool_MatrixLoaded Then ' bug with lost focus
            txtVal.SelectedText = "[" & lst_Matrix.Text & "]"
            lst_Matrix.Visible = False
        End If
    End Sub

    Private Sub pnl_MatrixResult_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnl_MatrixResult.Paint
        Dim br As Drawing.SolidBrush = New Drawing.SolidBrush(Color.Black)
        ' Fills the panel with black, one pixel short of its width and height.
        e.Graphics.FillRectangle(br, 0, 0, Me.pnl_MatrixResult.Width - 1, Me.pnl_MatrixResult.Height - 1)
    End Sub

    Private Sub Pnl_Ans_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pnl_Ans.Click, lbl_Answer.Click
        Pnl_Ans.Visible = False
    End Sub
    ''' <summary>
    ''' Shifts each character code down by the code of a password character, wrapping into 0 to 255
    ''' with the And mask. The password is used cyclically, starting from its second character: with
    ''' a 3-character password, text positions 1, 2, 3, 4 use password positions 2, 3, 1, 2. An
    ''' empty password returns the text unchanged.
    ''' </summary>
    Function DecryptText(ByRef strText As String, ByVal strPwd As String) As String
        Dim bytMod As Short, strModTxt As String
        Dim i As Short
        Dim bEncDec As Object
        If Not bEncDec Then strPwd = UCase(strPwd)

        If Len(strPwd) Then
            For i = 1 To Len(strText)
                bytMod = Asc(Mid(strText, i, 1))
                bytMod = bytMod - Asc(Mid(strPwd, i Mod Len(strPwd) + 1, 1))
                strModTxt = strModTxt & Chr(bytMod And &HFF)
            Next i
            DecryptText = strModTxt
        Else
            DecryptText = strText
        End If
    End Function
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub

    Private Sub MxCalcSE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Key codes follow System.Windows.Forms.Keys: 37 Left, 39 Right, 38 Up, 40 Down.
        Select Case e.KeyData
            Case 37
                ' In category 7, Left and Right move the caret in the focused From or To box. In
                ' other categories they act as the on-screen left and right buttons.
                If Category = 7 Then
                    If txt_From.Focused Then
                        If txt_From.SelectionStart > 0 Then txt_From.SelectionStart = txt_From.SelectionStart - 1
                    ElseIf txt_To.Focused Then
                        If txt_To.SelectionStart > 0 Then txt_To.SelectionStart = txt_To.SelectionStart - 1
                    End If
                Else
                    Pic_Left_Click(sender, e)
                End If
            Case 39
                If Category = 7 Then
                    If txt_From.Focused Then
                        txt_From.SelectionStart = txt_From.SelectionStart + 1
                    ElseIf txt_To.Focused Then
                        txt_To.SelectionStart = txt_To.SelectionStart + 1
                    End If
                Else
                    Pic_Right_Click(sender, e)
                End If

            Case 38
                ' Up steps through categories 1, 2, 3, 5, 4, 6, 8, and 11 to 13 to 1. Categories
                ' not listed stay as they are, but the display is still refreshed.
                Select Case Category
                    Case 1
                        Category = 2
                    Case 2
                        Category = 3
                    Case 3
                        Category = 5
                    Case 5
                        Category = 4
                    Case 4
                        Category = 6
                    Case 6
                        Category = 8
                    Case 11
                        Category = 13
                    Case 13
                        Category = 1
                End Select
                Set_Display()
            Case 40
                ' Down steps through categories 6, 4, 5, 3, 2, 1, 13, 11, 12, roughly reversing
                ' the Up order.
                Select Case Category
                    Case 1
                        Category = 13
                    Case 2
                        Category = 1
                    Case 3
                        Category = 2
                    Case 5
                        Category = 3
                    Case 4
                        Category = 5
                    Case 6
                        Category = 4
                    Case 11
                        Category = 12
                    Case 13
                        Category = 11
                End Select
                Set_Display()
            Case 13

        End Select
    End Sub

#Region "Forms"
    Public Enum To_Unit
        btn_1 = 0
        btn_2 = 1
    End Enum
#End Region

#End Region
#End Region
    Private Sub pnl_MatrixResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnl_MatrixResult.Click
        pnl_MatrixResult.Visible = False
    End Sub
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        pnl_MatrixResult.Visible = False
    End Sub
    Private Sub btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Close.Click
        PanelInput.Visible = False
    End Sub
    ''' <summary>
    ''' Mirrors every keystroke in the floating editor into the selected cell. In category 5 that is
    ''' C1FlexGrid1; in category 11 it is the matrix grid.
    ''' </summary>
    Private Sub txt_flexEdit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_flexEdit.TextChanged
        Select Case Category
            Case 5
                C1FlexGrid1.SetData(C1FlexGrid1.RowSel, C1FlexGrid1.ColSel, txt_flexEdit.Text, False)
            Case 11
                C1FlexGrid2.SetData(C1FlexGrid2.RowSel, C1FlexGrid2.ColSel, txt_flexEdit.Text, False)
        End Select
    End Sub
    ''' <summary>
    ''' Moving onto a data cell places the editor over it, loads the cell value and puts the caret
    ''' at the end. Moving onto a header row or column hides the editor.
    ''' </summary>
    Private Sub C1FlexGrid2_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid2.AfterSelChange
        Try
            If C1FlexGrid2.RowSel > 0 And C1FlexGrid2.ColSel > 0 Then
                txt_flexEdit_Position()
                txt_flexEdit.Text = C1FlexGrid2.GetData(C1FlexGrid2.RowSel, C1FlexGrid2.ColSel)
                txt_flexEdit.Focus()
                txt_flexEdit.Select(txt_flexEdit.Text.Length, 0)
            ElseIf C1FlexGrid2.ColSel = 0 Or C1FlexGrid2.RowSel = 0 Then
                txt_flexEdit.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Before the selection leaves a cell, the editor text is written into it. This happens only
    ''' when the current row is above 0 and the current column is above 1. Errors are swallowed.
    ''' </summary>
    Private Sub C1FlexGrid2_BeforeSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid2.BeforeSelChange
        Try
            If C1FlexGrid2.RowSel > 0 And C1FlexGrid2.ColSel > 1 Then
                txt_flexEdit_Position()
                C1FlexGrid2.SetData(C1FlexGrid2.RowSel, C1FlexGrid2.ColSel, txt_flexEdit.Text, False)
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
