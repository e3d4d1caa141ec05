''' <summary>
''' Keeps a fixed table of 27 matrix slots, A through Z plus Ans, and stores each slot's created
''' flag and row/column size as strings. The size property, and the default Item property that
''' forwards to it, finds a slot by name to read or write its size, and writing a size also updates
''' the flag. The three list functions scan the table and return slot names filtered by that flag,
''' so their results change only after sizes are written. Every lookup and scan uses the shared
''' field i as its loop index.
''' </summary>
Public Class Cmb_Matrix
    ''' <summary>
    ''' Rows 0 to 25 are A to Z and row 26 is Ans; column 0 holds the name, column 1 the created
    ''' flag ("0" or "1"), columns 2 and 3 the X and Y size, and column 4 the row's 1-based
    ''' position.
    ''' </summary>
    Dim CmbMatrix_Contents(26, 4) As String
    Private CmbMatrix_Name As String
    Private CmbMatrix_Row As String
    Private CmbMatrix_Column As String
    ''' <summary>
    ''' i is the loop index shared by every scan; each list function declares its own local temp,
    ''' which hides this one.
    ''' </summary>
    Private temp, i As Integer

    ''' <summary>
    ''' Every slot starts as not created with size 0 by 0, so at first CmbPopulate_NewMatrix returns
    ''' all 26 letters and the other two list functions return Nothing.
    ''' </summary>
    Sub New()
        CmbMatrix_Contents(0, 0) = "A"
        CmbMatrix_Contents(0, 1) = "0"
        CmbMatrix_Contents(0, 2) = "0"
        CmbMatrix_Contents(0, 3) = "0"
        CmbMatrix_Contents(0, 4) = "1"
        CmbMatrix_Contents(1, 0) = "B"
        CmbMatrix_Contents(1, 1) = "0"
        CmbMatrix_Contents(1, 2) = "0"
        CmbMatrix_Contents(1, 3) = "0"
        CmbMatrix_Contents(1, 4) = "2"
        CmbMatrix_Contents(2, 0) = "C"
        CmbMatrix_Contents(2, 1) = "0"
        CmbMatrix_Contents(2, 2) = "0"
        CmbMatrix_Contents(2, 3) = "0"
        CmbMatrix_Contents(2, 4) = "3"
        CmbMatrix_Contents(3, 0) = "D"
        CmbMatrix_Contents(3, 1) = "0"
        CmbMatrix_Contents(3, 2) = "0"
        CmbMatrix_Contents(3, 3) = "0"
        CmbMatrix_Contents(3, 4) = "4"
        CmbMatrix_Contents(4, 0) = "E"
        CmbMatrix_Contents(4, 1) = "0"
        CmbMatrix_Contents(4, 2) = "0"
        CmbMatrix_Contents(4, 3) = "0"
        CmbMatrix_Contents(4, 4) = "5"
        CmbMatrix_Contents(5, 0) = "F"
        CmbMatrix_Contents(5, 1) = "0"
        CmbMatrix_Contents(5, 2) = "0"
        CmbMatrix_Contents(5, 3) = "0"
        CmbMatrix_Contents(5, 4) = "6"
        CmbMatrix_Contents(6, 0) = "G"
        CmbMatrix_Contents(6, 1) = "0"
        CmbMatrix_Contents(6, 2) = "0"
        CmbMatrix_Contents(6, 3) = "0"
        CmbMatrix_Contents(6, 4) = "7"
        CmbMatrix_Contents(7, 0) = "H"
        CmbMatrix_Contents(7, 1) = "0"
        CmbMatrix_Contents(7, 2) = "0"
        CmbMatrix_Contents(7, 3) = "0"
        CmbMatrix_Contents(7, 4) = "8"
        CmbMatrix_Contents(8, 0) = "I"
        CmbMatrix_Contents(8, 1) = "0"
        CmbMatrix_Contents(8, 2) = "0"
        CmbMatrix_Contents(8, 3) = "0"
        CmbMatrix_Contents(8, 4) = "9"
        CmbMatrix_Contents(9, 0) = "J"
        CmbMatrix_Contents(9, 1) = "0"
        CmbMatrix_Contents(9, 2) = "0"
        CmbMatrix_Contents(9, 3) = "0"
        CmbMatrix_Contents(9, 4) = "10"
        CmbMatrix_Contents(10, 0) = "K"
        CmbMatrix_Contents(10, 1) = "0"
        CmbMatrix_Contents(10, 2) = "0"
        CmbMatrix_Contents(10, 3) = "0"
        CmbMatrix_Contents(10, 4) = "11"
        CmbMatrix_Contents(11, 0) = "L"
        CmbMatrix_Contents(11, 1) = "0"
        CmbMatrix_Contents(11, 2) = "0"
        CmbMatrix_Contents(11, 3) = "0"
        CmbMatrix_Contents(11, 4) = "12"
        CmbMatrix_Contents(12, 0) = "M"
        CmbMatrix_Contents(12, 1) = "0"
        CmbMatrix_Contents(12, 2) = "0"
        CmbMatrix_Contents(12, 3) = "0"
        CmbMatrix_Contents(12, 4) = "13"
        CmbMatrix_Contents(13, 0) = "N"
        CmbMatrix_Contents(13, 1) = "0"
        CmbMatrix_Contents(13, 2) = "0"
        CmbMatrix_Contents(13, 3) = "0"
        CmbMatrix_Contents(13, 4) = "14"
        CmbMatrix_Contents(14, 0) = "O"
        CmbMatrix_Contents(14, 1) = "0"
        CmbMatrix_Contents(14, 2) = "0"
        CmbMatrix_Contents(14, 3) = "0"
        CmbMatrix_Contents(14, 4) = "15"
        CmbMatrix_Contents(15, 0) = "P"
        CmbMatrix_Contents(15, 1) = "0"
        CmbMatrix_Contents(15, 2) = "0"
        CmbMatrix_Contents(15, 3) = "0"
        CmbMatrix_Contents(15, 4) = "16"
        CmbMatrix_Contents(16, 0) = "Q"
        CmbMatrix_Contents(16, 1) = "0"
        CmbMatrix_Contents(16, 2) = "0"
        CmbMatrix_Contents(16, 3) = "0"
        CmbMatrix_Contents(16, 4) = "17"
        CmbMatrix_Contents(17, 0) = "R"
        CmbMatrix_Contents(17, 1) = "0"
        CmbMatrix_Contents(17, 2) = "0"
        CmbMatrix_Contents(17, 3) = "0"
        CmbMatrix_Contents(17, 4) = "18"
        CmbMatrix_Contents(18, 0) = "S"
        CmbMatrix_Contents(18, 1) = "0"
        CmbMatrix_Contents(18, 2) = "0"
        CmbMatrix_Contents(18, 3) = "0"
        CmbMatrix_Contents(18, 4) = "19"
        CmbMatrix_Contents(19, 0) = "T"
        CmbMatrix_Contents(19, 1) = "0"
        CmbMatrix_Contents(19, 2) = "0"
        CmbMatrix_Contents(19, 3) = "0"
        CmbMatrix_Contents(19, 4) = "20"
        CmbMatrix_Contents(20, 0) = "U"
        CmbMatrix_Contents(20, 1) = "0"
        CmbMatrix_Contents(20, 2) = "0"
        CmbMatrix_Contents(20, 3) = "0"
        CmbMatrix_Contents(20, 4) = "21"
        CmbMatrix_Contents(21, 0) = "V"
        CmbMatrix_Contents(21, 1) = "0"
        CmbMatrix_Contents(21, 2) = "0"
        CmbMatrix_Contents(21, 3) = "0"
        CmbMatrix_Contents(21, 4) = "22"
        CmbMatrix_Contents(22, 0) = "W"
        CmbMatrix_Contents(22, 1) = "0"
        CmbMatrix_Contents(22, 2) = "0"
        CmbMatrix_Contents(22, 3) = "0"
        CmbMatrix_Contents(22, 4) = "23"
        CmbMatrix_Contents(23, 0) = "X"
        CmbMatrix_Contents(23, 1) = "0"
        CmbMatrix_Contents(23, 2) = "0"
        CmbMatrix_Contents(23, 3) = "0"
        CmbMatrix_Contents(23, 4) = "24"
        CmbMatrix_Contents(24, 0) = "Y"
        CmbMatrix_Contents(24, 1) = "0"
        CmbMatrix_Contents(24, 2) = "0"
        CmbMatrix_Contents(24, 3) = "0"
        CmbMatrix_Contents(24, 4) = "25"
        CmbMatrix_Contents(25, 0) = "Z"
        CmbMatrix_Contents(25, 1) = "0"
        CmbMatrix_Contents(25, 2) = "0"
        CmbMatrix_Contents(25, 3) = "0"
        CmbMatrix_Contents(25, 4) = "26"
        ' Ans has the same layout, but the new and resize/copy lists skip it; only
        ' CmbPopulate_Created_Matrix can return it.
        CmbMatrix_Contents(26, 0) = "Ans"
        CmbMatrix_Contents(26, 1) = "0"
        CmbMatrix_Contents(26, 2) = "0"
        CmbMatrix_Contents(26, 3) = "0"
        CmbMatrix_Contents(26, 4) = "27"
    End Sub
    Public Event CmbType_Click()
    ''' <summary>
    ''' Returns the names of slots that are not yet created, in table order, skipping Ans.
    ''' </summary>
    Public Function CmbPopulate_NewMatrix() As String()
        Dim temp As Integer
        i = 0
        For i = 0 To CmbMatrix_Contents.GetUpperBound(0)
            If CmbMatrix_Contents(i, 1) = "0" And CmbMatrix_Contents(i, 0) <> "Ans" Then
                ' The result grows by one for each match, so its length equals the match count;
                ' when nothing matches, the array is never allocated and the function returns
                ' Nothing rather than an empty array.
                ReDim Preserve CmbPopulate_NewMatrix(temp)
                CmbPopulate_NewMatrix.SetValue(CmbMatrix_Contents(i, 0), temp)
                temp += 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Runs the same scan as CmbPopulate_NewMatrix but keeps created slots other than Ans; for
    ''' example, after setting B to (2,3) and D to (1,1), it returns {"B","D"}.
    ''' </summary>
    Public Function CmbPopulate_ResizeCopy_Matrix() As String()
        Dim temp As Integer
        i = 0
        For i = 0 To CmbMatrix_Contents.GetUpperBound(0)
            If CmbMatrix_Contents(i, 1) = "1" And CmbMatrix_Contents(i, 0) <> "Ans" Then
                ReDim Preserve CmbPopulate_ResizeCopy_Matrix(temp)
                CmbPopulate_ResizeCopy_Matrix.SetValue(CmbMatrix_Contents(i, 0), temp)
                temp += 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Keeps every created slot, including Ans, so the result is the resize/copy list plus Ans
    ''' whenever Ans has a nonzero size.
    ''' </summary>
    Public Function CmbPopulate_Created_Matrix() As String()
        Dim temp As Integer
        i = 0
        For i = 0 To CmbMatrix_Contents.GetUpperBound(0)
            If CmbMatrix_Contents(i, 1) = "1" Then
                ReDim Preserve CmbPopulate_Created_Matrix(temp)
                CmbPopulate_Created_Matrix.SetValue(CmbMatrix_Contents(i, 0), temp)
                temp += 1
            End If
        Next
    End Function
    ''' <summary>
    ''' Finds the slot by an equality match on column 0; Get returns the stored X and Y as a Point,
    ''' and Set writes them and recomputes the flag.
    ''' </summary>
    Public Property CmbMatrix_Size(ByVal name As String) As Point
        Get
            i = 0
            For i = 0 To CmbMatrix_Contents.GetUpperBound(0)
                ' Exit For leaves i on the first matching row.
                If CmbMatrix_Contents(i, 0) = name Then Exit For
            Next
            ' If no row matched, the loop ends with i at 27, one past the last row, so this access
            ' throws IndexOutOfRangeException; Set fails the same way for an unknown name.
            CmbMatrix_Size.X = CInt(CmbMatrix_Contents(i, 2))
            CmbMatrix_Size.Y = CInt(CmbMatrix_Contents(i, 3))
        End Get
        Set(ByVal value As Point)
            i = 0
            For i = 0 To CmbMatrix_Contents.GetUpperBound(0)
                If CmbMatrix_Contents(i, 0) = name Then Exit For
            Next
            CmbMatrix_Contents(i, 2) = CStr(value.X)
            CmbMatrix_Contents(i, 3) = CStr(value.Y)
            ' A slot counts as not created only when both dimensions are 0; setting C to (3,0)
            ' still flags it "1", and setting it back to (0,0) returns it to the new-matrix list.
            If value.X = 0 And value.Y = 0 Then
                CmbMatrix_Contents(i, 1) = "0"
            Else
                CmbMatrix_Contents(i, 1) = "1"
            End If
        End Set
    End Property

    ''' <summary>
    ''' CmbMatrix(name) reads and sets CmbMatrix_Size(name).
    ''' </summary>
    Default Public Property Item(ByVal name As String) As Point
        Get
            Return CmbMatrix_Size(name)
        End Get
        Set(ByVal value As Point)
            CmbMatrix_Size(name) = value
        End Set
    End Property

End Class
