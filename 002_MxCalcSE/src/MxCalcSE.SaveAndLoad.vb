' Saves and restores the calculator's state in MxCalcData.xml through clsXML. Global settings go
' under OTHERS, and each mode's memory slots and inputs go under a section chosen by its Category
' number. Numbers are always stored with "." and are converted to and from decimalSeparator on
' each save and load. On closing, the settings are saved first, then Category is set to 0 and the
' per-mode save runs, which writes the previous mode and blanks the stored matrix slots.
' _LoadMatrix and _NewMatrix add a matrix to Matrix1 and a titled column to C1FlexGrid3. CmbMatrix
' keeps row and column counts, while Matrix1 keeps zero-based upper bounds one smaller.
Partial Public Class MxCalcSE
    Inherits Form

    ''' <summary>
    ''' Restores the current Category's saved values. Modes 1, 2 and 3 all read the MATH section, so
    ''' they share the same memory slots. Each comma list is split, then "." is turned into
    ''' decimalSeparator, and the slot at curr_mem is shown in txtVal. Any exception, such as
    ''' curr_mem lying past the split array or a short statsvalue list, is caught silently and
    ''' leaves the rest of that mode unloaded.
    ''' </summary>
    Private Sub Load_Data_byCategory()
        Try
            Dim arrTemp() As String
            Dim str_data As String
            Dim I As Integer
            str_data = "\MxCalcData.xml"
            Select Case Category
                Case 1, 2, 3
                    arr_Math = Split(clsXML.Read_XML(str_data, "MATH", "value"), ",")
                    For I = 0 To arr_Math.GetUpperBound(0)
                        ' The replacement runs after the split, so a comma decimal separator
                        ' cannot break the list: with separator ",", "1.5,,2,," gives the slots
                        ' "1,5", "", "2", "" and "".
                        arr_Math(I) = Replace(arr_Math(I), ".", decimalSeparator)
                    Next
                    txtVal.Text = arr_Math(curr_mem)
                Case 13
                    arr_BConv = Split(clsXML.Read_XML(str_data, "BASECONVERSION", "value"), ",")
                    For I = 0 To arr_BConv.GetUpperBound(0)
                        arr_BConv(I) = Replace(arr_BConv(I), ".", decimalSeparator)
                    Next
                    txtVal.Text = arr_BConv(curr_mem)
                Case 4
                    arr_Fin = Split(clsXML.Read_XML(str_data, "FINANCIAL", "value"), ",")
                    For I = 0 To arr_Fin.GetUpperBound(0)
                        arr_Fin(I) = Replace(arr_Fin(I), ".", decimalSeparator)
                    Next
                    txtVal.Text = arr_Fin(curr_mem)
                Case 11
                    ' The matrix slots are read from the file only while bool_Intialize is true;
                    ' otherwise five empty slots are made instead.
                    If bool_Intialize Then
                        arr_Matrix = Split(clsXML.Read_XML(str_data, "MATRIX", "Value"), ",")
                        For I = 0 To arr_Matrix.GetUpperBound(0)
                            arr_Matrix(I) = Replace(arr_Matrix(I), ".", decimalSeparator)
                        Next
                    Else
                        ' ReDim with upper bound 4 gives indices 0 to 4, the same five slots
                        ' Save_Data_byCategory joins.
                        ReDim arr_Matrix(4)
                        For I = 0 To arr_Matrix.GetUpperBound(0)
                            arr_Matrix(I) = ""
                        Next
                    End If
                    txtVal.Text = arr_Matrix(curr_mem)
                Case 5
                    arr_Stats = Split(clsXML.Read_XML(str_data, "STATISTICS", "value"), ",")
                    For I = 0 To arr_Stats.GetUpperBound(0)
                        arr_Stats(I) = Replace(arr_Stats(I), ".", decimalSeparator)
                    Next
                    txtVal.Text = arr_Stats(curr_mem)
                    ' Last_N and Val_N receive the stored strings through implicit conversion;
                    ' Val_N is then used as the number of statistics entries.
                    Last_N = clsXML.Read_XML(str_data, "STATISTICS", "lastn")
                    Val_N = clsXML.Read_XML(str_data, "STATISTICS", "valn")
                    arrTemp = clsXML.Read_XML(str_data, "STATISTICS", "statsvalue").Split(",")
                    For I = 0 To arrTemp.GetUpperBound(0)
                        arrTemp(I) = Replace(arrTemp(I), ".", decimalSeparator)
                    Next
                    arrlst.Clear()
                    ' stack_stats is resized only when Val_N is above 0. With 0 the loop below
                    ' does not run and stack_stats keeps its previous contents.
                    If Val_N > 0 Then ReDim stack_stats(Val_N - 1)
                    For I = 0 To Val_N - 1
                        ' arrlst is rebuilt with one stats object per entry, each carrying its
                        ' index, and stack_stats is filled with the same value.
                        arrlst.Add(New stats(I, arrTemp(I)))
                        stack_stats(I) = arrTemp(I)
                    Next
                Case 7
                    ' The stored value holds five "@"-separated fields in the order
                    ' Save_Data_byCategory writes them: property, from unit, from value, to unit,
                    ' to value.
                    arrTemp = clsXML.Read_XML(str_data, "UNITCONVERTER", "value").Split("@")
                    If arrTemp(0) <> "" Then
                        lst_Prop.Text = arrTemp(0)
                        If arrTemp(1) <> "" Then
                            ' str_UnitClicked is set to the side being restored before
                            ' lst_From_To.Text is assigned that side's unit.
                            str_UnitClicked = "From_Unit"
                            lst_From_To.Text = arrTemp(1)
                            lbl_From.Text = arrTemp(1)
                            txt_From.Text = ""
                            ' Clearing the box and then assigning SelectedText inserts the stored
                            ' value at the caret rather than replacing Text directly.
                            txt_From.SelectedText = arrTemp(2).Replace(".", decimalSeparator)
                        End If
                        If arrTemp(3) <> "" Then
                            str_UnitClicked = "To_Unit"
                            lst_From_To.Text = arrTemp(3)
                            lbl_To.Text = arrTemp(3)
                            txt_To.Text = ""
                            txt_To.SelectedText = arrTemp(4).Replace(".", decimalSeparator)
                        End If
                    Else
                        ' When no property was saved, nothing is restored and the caret is only
                        ' placed at the end of txt_From.
                        txt_From.Focus()    'set the cursor location
                        txt_From.Select(txt_From.Text.Length, 0)
                    End If
                Case 6
                    txtVal.Text = ""
                    txtVal.SelectedText = clsXML.Read_XML(str_data, "TIP", "value").Replace(".", decimalSeparator)
                    txt_Person.Text = clsXML.Read_XML(str_data, "TIP", "txt1").Replace(".", decimalSeparator)
                    txt_Percent.Text = clsXML.Read_XML(str_data, "TIP", "txt2").Replace(".", decimalSeparator)
                    ' A stored expression shorter than four characters cannot hold more than the
                    ' "TIP(" prefix, so all three tip inputs are reset to a bare "TIP(".
                    If txtVal.Text.Length < 4 Then
                        txtVal.Text = ""
                        txtVal.SelectedText = "TIP("
                        txt_Person.Text = ""
                        txt_Percent.Text = ""
                    End If

                    ' Show_Tip runs whether the values were restored or reset.
                    Show_Tip()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Load_Matrix_Data()

    End Sub
    ''' <summary>
    ''' Writes the mode that was active before, held in lst_Category, and only when one is recorded
    ''' (not -1) and it differs from Category. It is therefore meant to run after Category has moved
    ''' to the new mode. txtVal is first stored into the curr_mem slot, then all five slots are
    ''' joined with commas after decimalSeparator is turned back into ".". For example, slots "1,5",
    ''' "", "", "", "" with separator "," are saved as "1.5,,,,". Exceptions are caught silently.
    ''' </summary>
    Public Sub Save_Data_byCategory()

        Try
            Dim str_data As String
            Dim str_temp As String
            Dim I As Integer
            str_data = "\MxCalcData.xml"
            If lst_Category <> -1 And lst_Category <> Category Then
                Select Case lst_Category
                    Case 1, 2, 3
                        arr_Math(curr_mem) = txtVal.Text
                        ' Indices 0 to 4 are joined explicitly, so the array must hold at least
                        ' five entries; with fewer, the exception ends the save without writing.
                        clsXML.Write_XML(str_data, "MATH", "value", Replace(arr_Math(0), decimalSeparator, ".") & "," & Replace(arr_Math(1), decimalSeparator, ".") & "," & Replace(arr_Math(2), decimalSeparator, ".") & "," & Replace(arr_Math(3), decimalSeparator, ".") & "," & Replace(arr_Math(4), decimalSeparator, "."))
                    Case 13
                        arr_BConv(curr_mem) = txtVal.Text
                        clsXML.Write_XML(str_data, "BASECONVERSION", "value", Replace(arr_BConv(0), decimalSeparator, ".") & "," & Replace(arr_BConv(1), decimalSeparator, ".") & "," & Replace(arr_BConv(2), decimalSeparator, ".") & "," & Replace(arr_BConv(3), decimalSeparator, ".") & "," & Replace(arr_BConv(4), decimalSeparator, "."))
                    Case 4
                        arr_Fin(curr_mem) = txtVal.Text
                        clsXML.Write_XML(str_data, "FINANCIAL", "value", Replace(arr_Fin(0), decimalSeparator, ".") & "," & Replace(arr_Fin(1), decimalSeparator, ".") & "," & Replace(arr_Fin(2), decimalSeparator, ".") & "," & Replace(arr_Fin(3), decimalSeparator, ".") & "," & Replace(arr_Fin(4), decimalSeparator, "."))
                    Case 11
                        ' Category 0 is the value the closing handler sets. In that case the
                        ' matrix slots are stored as five empty fields, and txtVal is not copied
                        ' into a slot.
                        If Category = 0 Then
                            clsXML.Write_XML(str_data, "MATRIX", "Value", ",,,,")
                        Else
                            arr_Matrix(curr_mem) = txtVal.Text
                            clsXML.Write_XML(str_data, "MATRIX", "Value", Replace(arr_Matrix(0), decimalSeparator, ".") & "," & Replace(arr_Matrix(1), decimalSeparator, ".") & "," & Replace(arr_Matrix(2), decimalSeparator, ".") & "," & Replace(arr_Matrix(3), decimalSeparator, ".") & "," & Replace(arr_Matrix(4), decimalSeparator, "."))
                        End If
                    Case 5
                        arr_Stats(curr_mem) = txtVal.Text
                        clsXML.Write_XML(str_data, "STATISTICS", "value", Replace(arr_Stats(0), decimalSeparator, ".") & "," & Replace(arr_Stats(1), decimalSeparator, ".") & "," & Replace(arr_Stats(2), decimalSeparator, ".") & "," & Replace(arr_Stats(3), decimalSeparator, ".") & "," & Replace(arr_Stats(4), decimalSeparator, "."))
                        clsXML.Write_XML(str_data, "STATISTICS", "lastn", Last_N)
                        clsXML.Write_XML(str_data, "STATISTICS", "valn", Val_N)
                        ' Each entry's model that is empty or not numeric is stored as "0", and
                        ' every value gets a trailing comma. For example, Val_N 2 with models
                        ' "3,5" and "x" builds "3.5,0,", which is trimmed to "3.5,0".
                        For I = 0 To Val_N - 1
                            mystats = CType(arrlst(I), stats)
                            If mystats.model = "" Or Not IsNumeric(mystats.model) Then mystats.model = "0"
                            str_temp += mystats.model.Replace(decimalSeparator, ".") & ","
                        Next
                        ' str_temp stays Nothing when Val_N is 0, so the trim, which would fail on
                        ' Nothing, is skipped.
                        If str_temp Is Nothing Then
                            clsXML.Write_XML(str_data, "STATISTICS", "statsvalue", str_temp)
                        Else
                            clsXML.Write_XML(str_data, "STATISTICS", "statsvalue", str_temp.Substring(0, str_temp.Length - 1))
                        End If
                    Case 7
                        ' The field order matches what Load_Data_byCategory splits on "@". The
                        ' property is taken from lbl_Property here, while loading assigns it to
                        ' lst_Prop.
                        clsXML.Write_XML(str_data, "UNITCONVERTER", "value", lbl_Property.Text & "@" & lbl_From.Text & "@" & txt_From.Text.Replace(decimalSeparator, ".") & "@" & lbl_To.Text & "@" & txt_To.Text.Replace(decimalSeparator, "."))
                    Case 6
                        clsXML.Write_XML(str_data, "TIP", "value", txtVal.Text.Replace(decimalSeparator, "."))
                        clsXML.Write_XML(str_data, "TIP", "txt1", txt_Person.Text.Replace(decimalSeparator, "."))
                        clsXML.Write_XML(str_data, "TIP", "txt2", txt_Percent.Text.Replace(decimalSeparator, "."))
                End Select
            End If
            ' Whenever Category is 0, the stored matrix slots are blanked, whichever mode was
            ' saved above.
            If Category = 0 Then
                clsXML.Write_XML(str_data, "MATRIX", "Value", ",,,,")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads back the settings Save_Data writes.
    ''' </summary>
    Private Sub Load_Data()
        ' Values arrive as strings and are converted implicitly into each field. With no Try here,
        ' a failing read or conversion reaches the caller and leaves the later fields unread.
        Category = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "category")
        Angle_Type = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "angletype")
        Dec_Type = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "dectype")
        DecP = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "decp")
        Curr_index = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "currindex")
        tbase = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "base")
        tbit = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "bit")
        Pref_DateTime = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "datetimeformat")
        Pref_Sound = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "sound")
        ' curr_mem is the slot index Load_Data_byCategory uses to pick what txtVal shows.
        curr_mem = clsXML.Read_XML("\MxCalcData.xml", "OTHERS", "curr_mem")
    End Sub
    ''' <summary>
    ''' Writes the same OTHERS keys Load_Data reads. If one write throws, the remaining keys are
    ''' skipped silently.
    ''' </summary>
    Private Sub Save_Data()
        Try
            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "category", Category)
            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "angletype", Angle_Type)
            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "dectype", Dec_Type)
            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "decp", DecP)
            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "currindex", Curr_index)
            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "base", tbase)
            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "bit", tbit)
            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "datetimeformat", Pref_DateTime)
            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "sound", Pref_Sound)

            clsXML.Write_XML("\MxCalcData.xml", "OTHERS", "curr_mem", curr_mem)


        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds a matrix built from a name, zero-based upper bounds and values. Point is a structure
    ''' passed ByVal, so the +1 and -1 change only the local copy. CmbMatrix receives the counts and
    ''' Matrix1 the upper bounds: a 3-by-2 array comes in as (2,1) and is registered in CmbMatrix as
    ''' (3,2).
    ''' </summary>
    Public Sub _LoadMatrix(ByVal Mname As String, ByVal _xy As Point, ByVal arr(,) As Double)
        Dim index As Integer
        Dim e As EventArgs
        Dim o As Object
        ' The slot returned by Check_EmptyMatrix is used directly as the index into Matrix1.
        index = Check_EmptyMatrix()
        _xy.X = _xy.X + 1
        _xy.Y = _xy.Y + 1
        CmbMatrix(Mname) = _xy
        _xy.X = _xy.X - 1
        _xy.Y = _xy.Y - 1
        Matrix1(index).Matrix_size = _xy
        Matrix1(index).Matrix_Name = Mname
        ' Clone gives Matrix1 its own array, so later changes to the caller's Double array do not
        ' reach it.
        Matrix1(index).Create_NewMatrix = arr.Clone
        With C1FlexGrid3
            ' A new last column, titled with the matrix name, is added, sized to its text and
            ' selected.
            .Cols.Count += 1
            C1FlexGrid3(0, C1FlexGrid3.Cols.Count - 1) = Mname
            C1FlexGrid3.AutoSizeCol(C1FlexGrid3.Cols.Count - 1)
            C1FlexGrid3.Select(0, C1FlexGrid3.Cols.Count - 1)
            ' C1FlexGrid3_SelChange is called directly only when the new column is the grid's only
            ' column; o and e are passed as Nothing.
            If C1FlexGrid3.Cols.Count = 1 Then
                C1FlexGrid3_SelChange(o, e)
            End If
        End With

    End Sub

    Private Sub MxCalcSE_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Mono's Application.Exit raises Closing again on this form; that second call does nothing.
        Static bool_Closing As Boolean
        ' The Static flag persists across calls, so only the first Closing saves and exits.
        If bool_Closing Then Exit Sub
        bool_Closing = True
        Save_Data()
        ' Setting Category to 0 makes Save_Data_byCategory write the mode held in lst_Category and
        ' then blank the stored matrix slots.
        Category = 0 'reset category
        Save_Data_byCategory()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' After an orientation change the shell resizes the form: once loaded, at the Device_Type 1
    ''' sizes, the keys are laid out again for the screen, and the mode's function keys with them
    ''' while the form is shown (hidden, another window such as the currency one has its place).
    ''' </summary>
    Private Sub MxCalcSE_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Not bool_Intialize Then Exit Sub
            ' Only these two width-and-height pairs, 240×294 and 320×214, trigger a re-layout; any
            ' other size leaves the keys as they are.
            If (Me.Height = 294 And Me.Width = 240) Or (Me.Height = 214 And Me.Width = 320) Then
                Load_Images()
                If Me.Visible Then Set_Display()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Toggles PanelInput. When hidden, it is shown laid out as the New Matrix dialog, with a name
    ''' combo, row and column spinners, and OK and Cancel at fixed pixel positions; when visible, it
    ''' is hidden. TextBox1 is hidden because the same panel also serves other inputs.
    ''' </summary>
    Public Sub Matrix_Size()
        Try
            If PanelInput.Visible = False Then
                PanelInput.Visible = True
                PanelInput.Height = 104
                PanelInput.Width = 189

                lbl_Header.BackColor = Color.FromArgb(&H39, &H92, &HD6)
                lbl_Header.Width = 227
                lbl_Header.Text = "New Matrix"
                btn_Close.Left = 159
                btn_Close.Top = 1
                btn_Close.ForeColor = Color.White
                btn_Close.BackColor = Color.FromArgb(&H7C, &HB8, &HE4)

                lbl_Size_To.Width = 84
                lbl_Size_To.Top = 26
                lbl_Size_To.Text = "Matrix's Name"
                TextBox1.Visible = False
                Row_UpDown.Visible = True
                Column_UpDown.Visible = True
                cmb_Matrix.Visible = True
                lbl_Row.Visible = True
                lbl_Column.Visible = True

                btnOk.Top = 43
                btnOk.Left = 121
                btnOk.Width = 62
                btnOk.BackColor = Color.FromArgb(&HCE, &HDF, &HEF)
                btnCancel.Top = 78
                btnCancel.Left = 121
                btnCancel.Width = 62
                btnCancel.BackColor = Color.FromArgb(&HCE, &HDF, &HEF)

                lbl_Row.Top = 67
                lbl_Row.Left = 6
                lbl_Row.Width = 35
                lbl_Column.Top = 67
                lbl_Column.Left = 57
                lbl_Column.Width = 50

                cmb_Matrix.Top = 42
                cmb_Matrix.Left = 6
                cmb_Matrix.Width = 101
                Row_UpDown.Top = 81
                Row_UpDown.Left = 6

                Column_UpDown.Top = 81
                Column_UpDown.Left = 57
                ' The combo's list is taken from CmbMatrix.CmbPopulate_NewMatrix each time the
                ' panel opens.
                cmb_Matrix.DataSource = CmbMatrix.CmbPopulate_NewMatrix


                ' BringToFront keeps the panel above the other controls it overlaps.
                PanelInput.BringToFront()

            Else
                PanelInput.Visible = False
            End If
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Creates a zero-filled matrix named by cmb_Matrix.Text. The row and column counts kept in
    ''' CmbMatrix are turned into upper bounds: an entry of (3,2) gives o (2,1) and arr(2,1), which
    ''' is 3 rows by 2 columns. The grid column is then added as in _LoadMatrix.
    ''' </summary>
    Public Sub _NewMatrix()
        Dim index As Integer
        Dim o As Point
        Dim arr(,) As Double
        Dim e As EventArgs
        Dim ob As Object
        index = Check_EmptyMatrix()
        o = CmbMatrix(cmb_Matrix.Text)
        o.X = o.X - 1
        o.Y = o.Y - 1

        Matrix1(index).Matrix_size = o
        Matrix1(index).Matrix_Name = cmb_Matrix.Text
        ReDim arr(o.X, o.Y)
        Matrix1(index).Create_NewMatrix = arr
        With C1FlexGrid3
            .Cols.Count += 1
            C1FlexGrid3(0, C1FlexGrid3.Cols.Count - 1) = cmb_Matrix.Text
            C1FlexGrid3.AutoSizeCol(C1FlexGrid3.Cols.Count - 1)
            C1FlexGrid3.Select(0, C1FlexGrid3.Cols.Count - 1)
            If C1FlexGrid3.Cols.Count = 1 Then
                C1FlexGrid3_SelChange(ob, e)
            End If
        End With
    End Sub

End Class
