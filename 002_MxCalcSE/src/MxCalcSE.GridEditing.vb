' Drives the form's in-place editing: one shared input panel laid out as a new-size, copy or
' resize dialog, a text box placed over the selected grid cell, and the styling of the statistics
' and matrix grids. Category picks the mode: 5 is statistics data in C1FlexGrid1, and 11 is a
' matrix in C1FlexGrid2, with C1FlexGrid3's columns used to tell whether any matrix exists. Cell
' edits follow a fixed cycle. Each Before scroll or selection handler writes the overlay text back
' into the cell still selected, then the matching After handler moves the overlay to the new cell
' and loads its value. bool_flexStats, set while Data_Click rebinds the grid, stops that cycle,
' and many routines swallow exceptions silently.
Imports System.Windows.Forms
Imports System.Object
Imports DotNetMatrix
Imports System.Collections
Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Size Click"
    ''' <summary>
    ''' Toggles the shared PanelInput. When it is hidden, the call lays it out as the "New Data"
    ''' size prompt; when it is open, the call only hides it. Every control is set explicitly,
    ''' because Copy_Matrix and Resize_Matrix reuse the same panel and leave the spinners and combo
    ''' in other states.
    ''' </summary>
    Private Sub Size_Click()
        Try
            If PanelInput.Visible = False Then
                PanelInput.Visible = True
                PanelInput.BringToFront()
                PanelInput.Height = 88
                PanelInput.Width = 160
                lbl_Header.BackColor = Color.FromArgb(57, 146, 214)
                lbl_Header.Width = 159
                lbl_Header.Text = "New Data"
                btn_Close.Left = 133 : btn_Close.Top = 1
                btn_Close.ForeColor = Color.White
                btn_Close.BackColor = Color.FromArgb(124, 184, 228)
                lbl_Size_To.Width = 34 : lbl_Size_To.Top = 32
                lbl_Size_To.Text = "Size :"
                TextBox1.Visible = True
                Row_UpDown.Visible = False : Column_UpDown.Visible = False
                cmb_Matrix.Visible = False
                lbl_Row.Visible = False : lbl_Column.Visible = False
                btnOk.Top = 64 : btnOk.Left = 4 : btnOk.Width = 48 : btnOk.BackColor = Color.FromArgb(206, 223, 239)
                btnCancel.Top = 64 : btnCancel.Left = 58 : btnCancel.Width = 58 : btnCancel.BackColor = Color.FromArgb(206, 223, 239)
                TextBox1.Focus()
                ' Prefills the current count Val_N and selects all of it, so typing a new size
                ' replaces it.
                TextBox1.Text = Val_N
                TextBox1.Select(0, TextBox1.Text.Length)
            Else
                PanelInput.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Toggles PanelInput as the "Copy To" dialog. It refuses to open when C1FlexGrid3 has no
    ''' columns, which the code treats as no matrix existing. The destination list is rebuilt from
    ''' CmbMatrix.CmbPopulate_NewMatrix on every opening.
    ''' </summary>
    Public Sub Copy_Matrix()
        Try
            If PanelInput.Visible = False Then
                If C1FlexGrid3.Cols.Count = 0 Then
                    MsgBox("No Matrix Available For Copying")
                    Exit Sub
                End If
                PanelInput.Visible = True
                PanelInput.Height = 88
                PanelInput.Width = 160
                lbl_Header.BackColor = Color.FromArgb(57, 146, 214)
                lbl_Header.Width = 159
                lbl_Header.Text = "Copy Matrix"
                btn_Close.Left = 133 : btn_Close.Top = 1
                btn_Close.ForeColor = Color.White
                btn_Close.BackColor = Color.FromArgb(124, 184, 228)
                lbl_Size_To.Width = 58
                lbl_Size_To.Top = 26
                lbl_Size_To.Text = "Copy To :"
                TextBox1.Visible = False
                Row_UpDown.Visible = False : Column_UpDown.Visible = False
                cmb_Matrix.Visible = True
                lbl_Row.Visible = False : lbl_Column.Visible = False
                btnOk.Top = 64 : btnOk.Left = 4 : btnOk.Width = 48 : btnOk.BackColor = Color.FromArgb(206, 223, 239)
                btnCancel.Top = 64 : btnCancel.Left = 58 : btnCancel.Width = 58 : btnCancel.BackColor = Color.FromArgb(206, 223, 239)
                cmb_Matrix.Top = 42 : cmb_Matrix.Left = 6 : cmb_Matrix.Width = 101
                cmb_Matrix.DataSource = CmbMatrix.CmbPopulate_NewMatrix
                PanelInput.BringToFront()
            Else
                PanelInput.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Toggles PanelInput as the resize dialog, the only layout that shows the row and column
    ''' spinners with their labels. The panel widens to 189 and both buttons move to a right-hand
    ''' column at Left 121 to make room.
    ''' </summary>
    Public Sub Resize_Matrix()
        Try
            If PanelInput.Visible = False Then
                If C1FlexGrid3.Cols.Count = 0 Then
                    MsgBox("No Matrix Available For Editing")
                    Exit Sub
                End If
                PanelInput.Visible = True
                PanelInput.Height = 104
                PanelInput.Width = 189
                lbl_Header.BackColor = Color.FromArgb(57, 146, 214)
                lbl_Header.Width = 227
                lbl_Header.Text = "Resize Matrix"
                btn_Close.Left = 159 : btn_Close.Top = 1
                btn_Close.ForeColor = Color.White
                btn_Close.BackColor = Color.FromArgb(124, 184, 228)
                lbl_Size_To.Width = 84 : lbl_Size_To.Top = 26
                lbl_Size_To.Text = "Resize"
                TextBox1.Visible = False
                Row_UpDown.Visible = True : Column_UpDown.Visible = True
                cmb_Matrix.Visible = True
                lbl_Row.Visible = True : lbl_Column.Visible = True
                btnOk.Top = 43 : btnOk.Left = 121 : btnOk.Width = 62 : btnOk.BackColor = Color.FromArgb(206, 223, 239)
                btnCancel.Top = 78 : btnCancel.Left = 121 : btnCancel.Width = 62 : btnCancel.BackColor = Color.FromArgb(206, 223, 239)
                lbl_Row.Top = 67 : lbl_Row.Left = 6 : lbl_Row.Width = 35
                lbl_Column.Top = 67 : lbl_Column.Left = 57 : lbl_Column.Width = 50
                cmb_Matrix.Top = 42 : cmb_Matrix.Left = 6 : cmb_Matrix.Width = 101
                Row_UpDown.Top = 81 : Row_UpDown.Left = 6
                Column_UpDown.Top = 81 : Column_UpDown.Left = 57
                cmb_Matrix.DataSource = CmbMatrix.CmbPopulate_ResizeCopy_Matrix
                ' Preselects the name held in row 0 of the column currently selected in
                ' C1FlexGrid3, so the dialog opens on that matrix.
                cmb_Matrix.Text = C1FlexGrid3.Item(0, C1FlexGrid3.ColSel)
                PanelInput.BringToFront()
            Else
                PanelInput.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Back_Click - invoked when the back button is pressed"
    ''' <summary>
    ''' Closes the list and statistics panels. In statistics mode it first rebuilds stack_stats from
    ''' arrlst. If any step throws, the method exits before hiding lst_Matrix and PnlStatistics, so
    ''' they stay visible.
    ''' </summary>
    Public Sub Back_Click()
        Dim i As Integer
        Dim i_val As Integer
        Try
            If Category = 5 Then
                ' Sizes stack_stats to exactly Val_N elements. With Val_N = 4, i_val = 3 and the
                ' indices run 0 to 3. With Val_N = 0, i_val = -1 gives an empty array, and the
                ' loop below does not run.
                i_val = Val_N - 1
                If Val_N > 0 Then
                    ' Row -1 does not exist, so the selection is skipped when there is no data.
                    C1FlexGrid1.Select(i_val, 1)
                End If
                ReDim Preserve stack_stats(i_val)
                For i = 0 To Val_N - 1
                    mystats = arrlst(i)
                    ' Blank or non-numeric models are stored as "0", so stack_stats holds only
                    ' numeric text; for example "abc" becomes "0".
                    If mystats.model = "" Or Not IsNumeric(mystats.model) Then
                        mystats.model = "0"
                    End If
                    stack_stats(i) = mystats.model
                Next
            End If
            lst_Matrix.Visible = False
            PnlStatistics.Visible = False
        Catch
            Exit Sub
        End Try
    End Sub

#End Region

#Region "Text box for C1FlexGrid Edit"
    ''' <summary>
    ''' Places txt_flexEdit over the selected cell of the grid for the current Category. GetCellRect
    ''' returns bounds relative to the grid, so the grid's Top and Left are added to get form
    ''' coordinates. For example, a cell at Left 20, Top 40 in a grid at Left 10, Top 100 puts the
    ''' box at Left 30, Top 140.
    ''' </summary>
    Private Sub txt_flexEdit_Position()
        Dim rect As Rectangle
        Select Case Category
            Case 5
                ' Column 1 is the narrow read-only column set up by Apply_Style, so the box
                ' appears only from column 2 onward.
                If C1FlexGrid1.ColSel > 1 Then
                    txt_flexEdit.Visible = True
                    rect = C1FlexGrid1.GetCellRect(C1FlexGrid1.RowSel, C1FlexGrid1.ColSel)
                    txt_flexEdit.Top = rect.Top + C1FlexGrid1.Top
                    txt_flexEdit.Left = rect.Left + C1FlexGrid1.Left
                    txt_flexEdit.Height = rect.Height
                    txt_flexEdit.Width = rect.Width
                Else
                    txt_flexEdit.Visible = False
                End If
            Case 11
                ' Row 0 and column 0 are the read-only header cells styled by
                ' Apply_Style_GridMatrix, so only body cells get the box.
                If C1FlexGrid2.ColSel > 0 And C1FlexGrid2.RowSel > 0 Then
                    txt_flexEdit.Visible = True
                    rect = C1FlexGrid2.GetCellRect(C1FlexGrid2.RowSel, C1FlexGrid2.ColSel)
                    txt_flexEdit.Top = rect.Top + C1FlexGrid2.Top
                    txt_flexEdit.Left = rect.Left + C1FlexGrid2.Left
                    txt_flexEdit.Height = rect.Height
                    txt_flexEdit.Width = rect.Width
                Else
                    txt_flexEdit.Visible = False
                End If
        End Select
        ' For any other Category the box keeps its current visibility and is only brought to the
        ' front.
        txt_flexEdit.BringToFront()
    End Sub
    ''' <summary>
    ''' Loads C1FlexGrid2's selected cell into the overlay and puts the caret after the last
    ''' character, so typing appends rather than replaces.
    ''' </summary>
    Private Sub txt_flexEdit_Focus()
        Try
            txt_flexEdit.Text = C1FlexGrid2.GetData(C1FlexGrid2.RowSel, C1FlexGrid2.ColSel)
            txt_flexEdit.Focus()

            txt_flexEdit.Select(txt_flexEdit.Text.Length, 0)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Scrolling moves the cell on screen, so the overlay is repositioned and reloaded from the
    ''' cell, with the caret at the end.
    ''' </summary>
    Private Sub C1FlexGrid2_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid2.AfterScroll
        Try

            If C1FlexGrid2.RowSel > 0 And C1FlexGrid2.ColSel > 0 Then
                txt_flexEdit_Position()

                txt_flexEdit.Text = C1FlexGrid2.GetData(C1FlexGrid2.RowSel, C1FlexGrid2.ColSel)
                txt_flexEdit.Focus()
                txt_flexEdit.Select(txt_flexEdit.Text.Length, 0)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs before the scroll, so the overlay text is stored in the cell still under it. This
    ''' write-back applies only to columns past 1.
    ''' </summary>
    Private Sub C1FlexGrid2_BeforeScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid2.BeforeScroll
        Try
            If C1FlexGrid2.RowSel > 0 And C1FlexGrid2.ColSel > 1 Then
                txt_flexEdit_Position()

                C1FlexGrid2.SetData(C1FlexGrid2.RowSel, C1FlexGrid2.ColSel, txt_flexEdit.Text)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Second half of the edit cycle: once the new cell is selected, the overlay moves onto it and
    ''' shows its value. Selecting column 1 hides the box. The bool_flexStats check skips loading
    ''' while Data_Click is rebinding the grid.
    ''' </summary>
    Private Sub C1FlexGrid1_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid1.AfterSelChange
        Try
            If C1FlexGrid1.RowSel > 0 And C1FlexGrid1.ColSel > 1 And Not bool_flexStats Then
                txt_flexEdit_Position()
                txt_flexEdit.Text = C1FlexGrid1.GetData(C1FlexGrid1.RowSel, C1FlexGrid1.ColSel)
                txt_flexEdit.Focus()
                txt_flexEdit.Select(txt_flexEdit.Text.Length, 0)
            ElseIf C1FlexGrid1.ColSel = 1 Then
                txt_flexEdit.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' First half of the edit cycle: before the selection moves, the typed text is stored into the
    ''' cell being left, so the After handler can then load the next cell without losing the edit.
    ''' </summary>
    Private Sub C1FlexGrid1_BeforeSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid1.BeforeSelChange
        Try
            If C1FlexGrid1.RowSel > 0 And C1FlexGrid1.ColSel > 1 And Not bool_flexStats Then
                txt_flexEdit_Position()
                C1FlexGrid1.SetData(C1FlexGrid1.RowSel, C1FlexGrid1.ColSel, txt_flexEdit.Text)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same reposition-and-reload as after a selection change, because scrolling shifts the
    ''' selected cell's rectangle.
    ''' </summary>
    Private Sub C1FlexGrid1_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid1.AfterScroll
        Try
            If C1FlexGrid1.RowSel > 0 And C1FlexGrid1.ColSel > 1 And Not bool_flexStats Then
                txt_flexEdit_Position()
                txt_flexEdit.Text = C1FlexGrid1.GetData(C1FlexGrid1.RowSel, C1FlexGrid1.ColSel)
                txt_flexEdit.Focus()
                txt_flexEdit.Select(txt_flexEdit.Text.Length, 0)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Commits the overlay text to the current cell before the scroll moves it.
    ''' </summary>
    Private Sub C1FlexGrid1_BeforeScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid1.BeforeScroll
        Try
            If C1FlexGrid1.RowSel > 0 And C1FlexGrid1.ColSel > 1 And Not bool_flexStats Then
                txt_flexEdit_Position()
                C1FlexGrid1.SetData(C1FlexGrid1.RowSel, C1FlexGrid1.ColSel, txt_flexEdit.Text)
            End If
        Catch ex As Exception
            ' Unlike the other handlers, this one reports a failure to the user.
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

#End Region

#Region "Data_Click - accepts the user input data "
    ''' <summary>
    ''' Opens the data view for the current Category. It creates the statistics controls on first
    ''' use, when Statsbtn is Nothing, and repositions them on every call.
    ''' </summary>
    Public Sub Data_Click()
        If Statsbtn Is Nothing Then Create_Satistics_Matrix()
        Set_Location_Stats_Matrix_NumericPad()
        Dim e As EventArgs
        Dim sender As Object
        Select Case Category
            Case 5  'STATS DATA ENTRY PAD
                Label6.Visible = True
                Label6.Text = "N :" & CStr(Val_N)
                Label7.Text = "Data"

                ' The grid is unbound and then rebound to arrlst so it rebuilds from the current
                ' list. bool_flexStats stays True during binding, so the selection and scroll
                ' handlers do not copy overlay text into rows as they are created.
                If Val_N > 0 Then
                    C1FlexGrid1.DataSource = Nothing
                    C1FlexGrid1.Refresh()
                    bool_flexStats = True
                    C1FlexGrid1.DataSource = arrlst
                    bool_flexStats = False
                    C1FlexGrid1.Refresh()
                ElseIf Val_N = 0 Then
                    ' With no data the grid stays disabled until a size is entered through
                    ' Size_Click.
                    C1FlexGrid1.Enabled = False
                    MsgBox("Tap on Size button to enter data")
                End If
                Apply_Style()
                TextBox1.Select(1, TextBox1.Text.Length)

            Case 11 'MATRIX
                Label6.Visible = False
                Apply_Style_GridMatrix()
                If C1FlexGrid3.Cols.Count = 0 Then
                    Label7.Text = "No Matrix"
                    MsgBox("Tap on New button to create a new matrix")
                    txt_flexEdit.Text = ""
                    txt_flexEdit.Visible = False
                Else
                    ' Reuses C1FlexGrid3's selection handler to load the current matrix. sender
                    ' and e are never assigned, so both are passed as Nothing.
                    Me.C1FlexGrid3_SelChange(sender, e)
                End If
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Styles column 0 and row 0 of C1FlexGrid2 as a centred, read-only header with white text on
    ''' cadet blue, using one shared style. It is skipped on an empty grid, where Cols(0) or Rows(0)
    ''' would not exist, but the border colour is set in every case.
    ''' </summary>
    Public Sub Apply_Style_GridMatrix()
        Dim style_row0 As C1.Win.C1FlexGrid.CellStyle
        If C1FlexGrid2.Cols.Count > 0 And C1FlexGrid2.Rows.Count > 0 Then
            style_row0 = C1FlexGrid2.Cols(0).StyleNew
            style_row0.BackColor = Color.CadetBlue
            style_row0.ForeColor = Color.White
            style_row0.TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Raised
            C1FlexGrid2.Cols(0).Width = 40
            C1FlexGrid2.Cols(0).Style = style_row0
            C1FlexGrid2.Rows(0).Style = style_row0
            C1FlexGrid2.Cols(0).AllowEditing = False
            C1FlexGrid2.Rows(0).AllowEditing = False
            C1FlexGrid2.Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            C1FlexGrid2.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End If
        C1FlexGrid2.Styles.Normal.Border.Color = Color.SteelBlue
        C1FlexGrid2.Styles.Alternate.Border.Color = Color.SteelBlue
    End Sub
    ''' <summary>
    ''' Gives the result grid C1FlexGrid4 the same header width, read-only state and centring,
    ''' without the colours.
    ''' </summary>
    Public Sub Apply_Style_ResultMatrix()
        If C1FlexGrid4.Cols.Count > 0 And C1FlexGrid4.Rows.Count > 0 Then
            C1FlexGrid4.Cols(0).Width = 40
            C1FlexGrid4.Cols(0).AllowEditing = False
            C1FlexGrid4.Rows(0).AllowEditing = False
            C1FlexGrid4.Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            C1FlexGrid4.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End If
        C1FlexGrid4.Styles.Normal.Border.Color = Color.SteelBlue
        C1FlexGrid4.Styles.Alternate.Border.Color = Color.SteelBlue
    End Sub
    ''' <summary>
    ''' Lays out the statistics grid. A width and height of zero hide column 0 and row 0. Column 1
    ''' becomes a 40-wide read-only column, and column 2 becomes the 180-wide data column.
    ''' </summary>
    Public Sub Apply_Style()
        Try
            Dim row0 As String = "N :" & Val_N.ToString
            Dim col0 As String = "DATA"

            C1FlexGrid1.Cols(0).Width = 0
            C1FlexGrid1.Rows(0).Height = 0
            ' With Val_N = 0 only the hiding is applied. If the grid has fewer than three columns,
            ' indexing Cols(2) throws, and the empty Catch ignores it.
            If Val_N > 0 Then
                C1FlexGrid1.Cols(1).Width = 40
                C1FlexGrid1.Cols(2).Width = 180
                C1FlexGrid1.Styles.Normal.Border.Color = Color.SteelBlue
                C1FlexGrid1.Cols(1).AllowEditing = False
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
