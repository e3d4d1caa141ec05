' Lets the user pick one of three equation types from a list: a quadratic, two linear equations in
' x and y, or three in x, y and z. It shows that type's coefficient boxes and writes the solution
' into the result boxes. Choosing a type first saves the boxes of the type shown so far to an XML
' file as one comma-joined string, then lays out the new type and reloads its stored values. A
' picture-button keypad, cut from skin bitmaps by Copy, types into the focused box or runs
' Calculate, Clear and Delete. A menu panel, built on first use, hands control to obj_main1 or to
' FuncClass. The Load handler builds keypad and menu, fits them to the window size, then selects
' the stored type; Closing saves again and closes obj_main1 unless a menu choice set bool_close.
Imports System.Drawing.Imaging
Imports System.Math
Public Class Equation_Solver
    Inherits System.Windows.Forms.Form

'--------------------------------------------------------------------
'  Name: Equation_Solver.vb
'  Description: This file has code for Equation Solver form.
'--------------------------------------------------------------------

    Dim int_width, int_height As Integer
    ''' <summary>
    ''' Form-level loop counter shared by the loops in Create_Keypad and Menu_Click.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Keypad buttons, which Create_Keypad fills at indexes 0 to 18. Index 0 toggles the list, 1 to
    ''' 3 are Enter, Clear All and Back, and 4 opens the menu. Indexes 5 to 13 are digits 1 to 9,
    ''' then 14 is "0", 15 the decimal separator and 16 "+/-". KeyPad_Click tells them apart only by
    ''' their Text.
    ''' </summary>
    Dim btn_Keypad() As PictureButton
    ''' <summary>
    ''' Menu buttons. Create_Menu creates and wires them; Load_buttons later gives them text, bounds
    ''' and images. Indexes 0 to 8 form the first page, 14 to 22 the second page, and 9 to 13 the
    ''' bottom row.
    ''' </summary>
    Dim Menubtn() As PictureButton
    ''' <summary>
    ''' Set at the end of the Load handler; the Resize handler returns early until then, so relayout
    ''' never runs before Create_Keypad has filled btn_Keypad.
    ''' </summary>
    Dim bool_Initialize As Boolean
    ''' <summary>
    ''' True once Load_buttons has run, so the menu images are cut only on the first opening of the
    ''' menu.
    ''' </summary>
    Dim bool_Menu As Boolean
    ''' <summary>
    ''' Index of the equation type whose values the boxes hold now. While it is -1, Save_Data_Solver
    ''' writes nothing, so the empty boxes from before the first selection are never stored.
    ''' </summary>
    Dim last_category As Integer = -1
    ''' <summary>
    ''' Set by menu choices just before Me.Close, so that the Closing handler leaves obj_main1 open;
    ''' closing the form any other way leaves it False.
    ''' </summary>
    Dim bool_close As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Saves under the old type, then shows the new one. For example, going from quadratic (0) to
    ''' the three-unknown type (2) writes five values under "quadratic", then Show_CSimultaneous
    ''' fills all fifteen boxes from the "cubic" entry.
    ''' </summary>
    Private Sub lst_Functions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_Functions.SelectedIndexChanged
        'When list box index changed, function below executes.

        sound_play()
        ' Must come before the Show_ call, because last_category still names the old type and the
        ' boxes still hold its values; after the Show_ call they hold the new type's values.
        Save_Data_Solver()

        Select Case lst_Functions.SelectedIndex
            Case 0
                Show_Quadratic()
            Case 1
                Show_QSimultaneous()
            Case 2
                Show_CSimultaneous()
        End Select

        ' The list hides once a type is picked; the "_lst" keypad button shows it again.
        lst_Functions.Visible = False
        lbl_Head.Text = lst_Functions.Text

        ' Recorded last, so the next change of type or the Closing handler saves these boxes under
        ' this type's key.
        last_category = lst_Functions.SelectedIndex
    End Sub

    ''' <summary>
    ''' Lays out a·x² + b·x + c = 0 on row one: txt_X1 holds a, txt_Y1 holds b and txt_Z1 holds c.
    ''' The two roots go to txt_RX and txt_RY, and all row-two, row-three, constant and z-result
    ''' boxes are hidden.
    ''' </summary>
    Sub Show_Quadratic()
        'This function executes when shows quadratic equation inputs

        lbl_X1.Text = "x²+"
        lbl_Y1.Text = "x +"
        lbl_Z1.Text = "= 0"

        txt_E1.Visible = False
        txt_E2.Visible = False
        txt_E3.Visible = False
        txt_Z1.Visible = True

        lbl_X2.Visible = False
        lbl_Y2.Visible = False
        lbl_Z2.Visible = False

        txt_X2.Visible = False
        txt_Y2.Visible = False
        txt_Z2.Visible = False

        lbl_X3.Visible = False
        lbl_Y3.Visible = False
        lbl_Z3.Visible = False

        txt_X3.Visible = False
        txt_Y3.Visible = False
        txt_Z3.Visible = False

        lbl_R1.Text = "x1="
        lbl_R2.Text = "x2="
        lbl_R3.Visible = False
        txt_RZ.Visible = False

        ' Load_Data_Solver picks its stored entry by lst_Functions.SelectedIndex, so it runs after
        ' the layout. Putting the caret at the end of txt_X1 makes keypad digits append to the
        ' loaded value.
        Load_Data_Solver()
        txt_X1.Focus()
        txt_X1.Select(txt_X1.Text.Length, 0)

    End Sub

    ''' <summary>
    ''' Lays out a1·x + b1·y = e1 and a2·x + b2·y = e2. Rows one and two use the X, Y and E boxes,
    ''' and the answers go to txt_RX and txt_RY.
    ''' </summary>
    Sub Show_QSimultaneous()

        lbl_X1.Text = "x +"
        lbl_Y1.Text = "y "
        lbl_Z1.Text = "  ="
        lbl_Z2.Text = "  ="
        lbl_Z3.Text = "  ="
        lbl_Y2.Text = "y "

        ' The E boxes hold the right-hand constants; the z coefficient boxes and the z result stay
        ' hidden for two unknowns.
        txt_E1.Visible = True
        txt_E2.Visible = True
        txt_E3.Visible = False
        txt_Z1.Visible = False

        lbl_X2.Visible = True
        lbl_Y2.Visible = True
        lbl_Z2.Visible = True

        txt_X2.Visible = True
        txt_Y2.Visible = True
        txt_Z2.Visible = False

        lbl_X3.Visible = False
        lbl_Y3.Visible = False
        lbl_Z3.Visible = False

        txt_X3.Visible = False
        txt_Y3.Visible = False
        txt_Z3.Visible = False

        lbl_R1.Text = "x ="
        lbl_R2.Text = "y ="
        lbl_R3.Visible = False
        txt_RZ.Visible = False

        Load_Data_Solver()
        txt_X1.Focus()
        txt_X1.Select(txt_X1.Text.Length, 0)

    End Sub

    ''' <summary>
    ''' Lays out three rows a·x + b·y + c·z = e, using the X, Y, Z and E boxes of rows one to three,
    ''' and shows the third result box for z.
    ''' </summary>
    Sub Show_CSimultaneous()

        lbl_X1.Text = "x +"
        lbl_Y1.Text = "y +"
        lbl_Z1.Text = "z ="
        lbl_Z2.Text = "z ="
        lbl_Z3.Text = "z ="
        lbl_Y2.Text = "y +"

        txt_E1.Visible = True
        txt_E2.Visible = True
        txt_E3.Visible = True
        txt_Z1.Visible = True

        lbl_X2.Visible = True
        lbl_Y2.Visible = True
        lbl_Z2.Visible = True

        txt_X2.Visible = True
        txt_Y2.Visible = True
        txt_Z2.Visible = True

        lbl_X3.Visible = True
        lbl_Y3.Visible = True
        lbl_Z3.Visible = True

        txt_X3.Visible = True
        txt_Y3.Visible = True
        txt_Z3.Visible = True

        lbl_R1.Text = "x ="
        lbl_R2.Text = "y ="
        lbl_R3.Text = "z ="
        lbl_R3.Visible = True
        txt_RZ.Visible = True

        Load_Data_Solver()
        txt_X1.Focus()
        txt_X1.Select(txt_X1.Text.Length, 0)

    End Sub

    ''' <summary>
    ''' Joins the boxes of the type named by last_category with commas, in a fixed field order that
    ''' Load_Data_Solver reads back by index. Each local decimal separator is turned into "." so
    ''' that a "," separator cannot split one number into two fields. For example, a=1, b=-3, c=2
    ''' with roots 2 and 1 is stored under "quadratic" as "1,-3,2,2,1". The key strings here must
    ''' match those in Load_Data_Solver character for character.
    ''' </summary>
    Sub Save_Data_Solver()
        'This function saves input and settings of the equation solver

        Dim Data As String

        ' Before the first type has been chosen, the boxes belong to no type, so there is nothing
        ' to store.
        If last_category = -1 Then Exit Sub

        Select Case last_category
            Case 0
                Data = txt_X1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Y1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Z1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_RX.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_RY.Text.Replace(decimalSeparator, ".")
                clsXML.Write_XML("\" & "MxCalcData.xml", "SOLVER", "quadratic", Data)

            Case 1
                Data = txt_X1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Y1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_E1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_X2.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Y2.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_E2.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_RX.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_RY.Text.Replace(decimalSeparator, ".")
                clsXML.Write_XML("\" & "MxCalcData.xml", "SOLVER", "simultneous", Data)

            Case 2
                Data = txt_X1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Y1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Z1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_E1.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_X2.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Y2.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Z2.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_E2.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_X3.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Y3.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_Z3.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_E3.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_RX.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_RY.Text.Replace(decimalSeparator, ".") & "," & _
                        txt_RZ.Text.Replace(decimalSeparator, ".")
                clsXML.Write_XML("\" & "MxCalcData.xml", "SOLVER", "cubic", Data)

        End Select
    End Sub

    ''' <summary>
    ''' Reads the stored string for the selected type and splits it on commas into the boxes in the
    ''' order Save_Data_Solver wrote them, turning "." back into the local separator. It expects as
    ''' many fields as that save writes: 5, 8 or 15. A shorter string makes the indexing throw.
    ''' </summary>
    Private Sub Load_Data_Solver()
        'This function loads data into text boxes

        Dim Data As String
        Dim split_Data() As String

        Select Case lst_Functions.SelectedIndex
            Case 0
                Data = clsXML.Read_XML("\" & "MxCalcData.xml", "SOLVER", "quadratic")
                split_Data = Data.Split(","c)
                txt_X1.Text = split_Data(0).Replace(".", decimalSeparator)
                txt_Y1.Text = split_Data(1).Replace(".", decimalSeparator)
                txt_Z1.Text = split_Data(2).Replace(".", decimalSeparator)
                txt_RX.Text = split_Data(3).Replace(".", decimalSeparator)
                txt_RY.Text = split_Data(4).Replace(".", decimalSeparator)

            Case 1
                Data = clsXML.Read_XML("\" & "MxCalcData.xml", "SOLVER", "simultneous")
                split_Data = Data.Split(","c)
                txt_X1.Text = split_Data(0).Replace(".", decimalSeparator)
                txt_Y1.Text = split_Data(1).Replace(".", decimalSeparator)
                txt_E1.Text = split_Data(2).Replace(".", decimalSeparator)
                txt_X2.Text = split_Data(3).Replace(".", decimalSeparator)
                txt_Y2.Text = split_Data(4).Replace(".", decimalSeparator)
                txt_E2.Text = split_Data(5).Replace(".", decimalSeparator)
                txt_RX.Text = split_Data(6).Replace(".", decimalSeparator)
                txt_RY.Text = split_Data(7).Replace(".", decimalSeparator)

            Case 2
                Data = clsXML.Read_XML("\" & "MxCalcData.xml", "SOLVER", "cubic")
                split_Data = Data.Split(","c)
                txt_X1.Text = split_Data(0).Replace(".", decimalSeparator)
                txt_Y1.Text = split_Data(1).Replace(".", decimalSeparator)
                txt_Z1.Text = split_Data(2).Replace(".", decimalSeparator)
                txt_E1.Text = split_Data(3).Replace(".", decimalSeparator)
                txt_X2.Text = split_Data(4).Replace(".", decimalSeparator)
                txt_Y2.Text = split_Data(5).Replace(".", decimalSeparator)
                txt_Z2.Text = split_Data(6).Replace(".", decimalSeparator)
                txt_E2.Text = split_Data(7).Replace(".", decimalSeparator)
                txt_X3.Text = split_Data(8).Replace(".", decimalSeparator)
                txt_Y3.Text = split_Data(9).Replace(".", decimalSeparator)
                txt_Z3.Text = split_Data(10).Replace(".", decimalSeparator)
                txt_E3.Text = split_Data(11).Replace(".", decimalSeparator)
                txt_RX.Text = split_Data(12).Replace(".", decimalSeparator)
                txt_RY.Text = split_Data(13).Replace(".", decimalSeparator)
                txt_RZ.Text = split_Data(14).Replace(".", decimalSeparator)

        End Select

        ' Records the selected type so the Load handler can reselect it the next time the form
        ' opens.
        clsXML.Write_XML("\" & "MxCalcData.xml", "SOLVER", "type", CStr(lst_Functions.SelectedIndex))

    End Sub

    ''' <summary>
    ''' Empties all fifteen boxes, hidden ones included, so no value from another type lingers.
    ''' </summary>
    Sub Clear()
        'This function clears all inputs and results

        txt_X1.Text = ""
        txt_Y1.Text = ""
        txt_Z1.Text = ""

        txt_X2.Text = ""
        txt_Y2.Text = ""
        txt_Z2.Text = ""

        txt_X3.Text = ""
        txt_Y3.Text = ""
        txt_Z3.Text = ""

        txt_E1.Text = ""
        txt_E2.Text = ""
        txt_E3.Text = ""

        txt_RX.Text = ""
        txt_RY.Text = ""
        txt_RZ.Text = ""

    End Sub
    ''' <summary>
    ''' Clearing the results first means that a solver which exits early, on all-zero input or an
    ''' unsolvable system, leaves the result boxes blank rather than showing an earlier answer.
    ''' </summary>
    Private Sub Calculate()
        'This function checks the equation solving type and executes related function

        txt_RX.Text = ""
        txt_RY.Text = ""
        txt_RZ.Text = ""

        Select Case lst_Functions.SelectedIndex
            Case 0
                Calculate_Quadratic()
            Case 1
                Calculate_QSimultaneous()
            Case 2
                Calculate_CSimultaneous()
        End Select

    End Sub

    ''' <summary>
    ''' An empty box counts as 0. Text that CDbl cannot read, such as a lone "-", throws, and the
    ''' Try in KeyPad_Click swallows the exception, so the results simply stay blank.
    ''' </summary>
    Sub Calculate_Quadratic()
        'This function calculates the roots of quadratic equation

        Dim A, B, C As Double
        Dim X1, X2 As Double

        If txt_X1.Text = "" Then A = 0 Else A = CDbl(txt_X1.Text)
        If txt_Y1.Text = "" Then B = 0 Else B = CDbl(txt_Y1.Text)
        If txt_Z1.Text = "" Then C = 0 Else C = CDbl(txt_Z1.Text)

        ' With every coefficient zero there is nothing to solve, and the results stay blank from
        ' Calculate.
        If A = 0 And B = 0 And C = 0 Then
            Exit Sub
        End If

        ' With no x² term the equation is linear, b·x + c = 0, so x = -c/b. For example, 2x + 4 =
        ' 0 gives -2 in txt_RX.
        If A = 0 Then
            X1 = -(C / B)
            ' Assigning the Double to Text converts it with the current culture, so the shown
            ' separator matches the one the keypad types.
            txt_RX.Text = X1
            txt_RY.Text = ""
            Exit Sub
        End If

        ' The discriminant b² - 4ac chooses the case. A negative value shows the message and
        ' leaves both boxes blank. Zero puts the single root into both boxes; for x² - 2x + 1 that
        ' is 1.
        If (B ^ 2 - 4 * A * C) < 0 Then
            MsgBox("There is no real roots to equation")
        ElseIf (B ^ 2 - 4 * A * C) = 0 Then
            MsgBox("There is only one root to equation")
            X1 = -(B / (2 * A))
            txt_RX.Text = X1
            txt_RY.Text = X1
        Else
            ' Two distinct roots: for x² - 3x + 2 the discriminant is 9 - 8 = 1, so X1 = (3+1)/2 =
            ' 2 and X2 = (3-1)/2 = 1.
            X1 = (-B + Sqrt(B ^ 2 - 4 * A * C)) / (2 * A)
            X2 = (-B - Sqrt(B ^ 2 - 4 * A * C)) / (2 * A)
            txt_RX.Text = X1
            txt_RY.Text = X2

        End If
    End Sub

    ''' <summary>
    ''' Solves the pair by eliminating one unknown at a time: X = (e1·b2 - e2·b1)/(a1·b2 - b1·a2)
    ''' and Y = (e1·a2 - e2·a1)/(b1·a2 - a1·b2). Here A, B and E1 hold row one, and C, C1 and E2
    ''' hold row two.
    ''' </summary>
    Sub Calculate_QSimultaneous()
        'This function calculates the results of quadratic form simultaneous equations

        Dim A, B, C, C2, C1, CE, CE2, E1, E2 As Double
        Dim X, Y As Double

        If txt_X1.Text = "" Then A = 0 Else A = CDbl(txt_X1.Text)
        If txt_Y1.Text = "" Then B = 0 Else B = CDbl(txt_Y1.Text)
        If txt_E1.Text = "" Then E1 = 0 Else E1 = CDbl(txt_E1.Text)

        If txt_X2.Text = "" Then C = 0 Else C = CDbl(txt_X2.Text)
        If txt_Y2.Text = "" Then C1 = 0 Else C1 = CDbl(txt_Y2.Text)
        If txt_E2.Text = "" Then E2 = 0 Else E2 = CDbl(txt_E2.Text)

        ' When both rows have the same x and y coefficients, as in x+y=3 and x+y=5, both
        ' denominators a1·b2 - b1·a2 are zero, so the message is shown and no result is written.
        If A = C And B = C1 Then
            MsgBox("Is not a linear Equation")
            Exit Sub
        End If

        C2 = B * C
        ' Both equations are scaled so y cancels: the first by C1, the second by B. For x+y=3,
        ' x-y=1: X=(3*(-1)-1*1)/(1*(-1)-1)=2.
        X = (E1 * C1 - E2 * B) / (A * C1 - C2)
        ' C1 is overwritten with C1*A here, so the check above and X have to come first, while it
        ' still holds the second row's own y coefficient.
        C1 = C1 * A

        ' The constants are scaled so x cancels: the first by row two's x coefficient, the second
        ' by row one's.
        CE = E1 * C
        CE2 = E2 * A

        ' Continuing x+y=3, x-y=1: CE = 3·1 = 3, CE2 = 1·1 = 1, C2 = 1 and C1 = -1, so Y =
        ' (3-1)/(1-(-1)) = 1.
        Y = (CE - CE2) / (C2 - C1)

        txt_RX.Text = X
        txt_RY.Text = Y
    End Sub
    ''' <summary>
    ''' Gaussian elimination with back substitution. All arrays are used from index 1, and array2
    ''' keeps the row multipliers. For x+y+z=6, x+2y+3z=14, x-y+z=2, elimination leaves rows
    ''' (1,1,1|6), (0,1,2|8) and (0,0,4|12). That gives z = 3, then y = 8 - 2·3 = 2, then x = 6 - 2
    ''' - 3 = 1.
    ''' </summary>
    Sub Calculate_CSimultaneous()
        'This function calculates the results of cubic form simultaneous equations

        Dim array(3, 3) As Double, B(3) As Double, I, J, K As Integer
        Dim array2(3, 3) As Double, X(3) As Double, Sum, temp As Object

        ' Row r of array holds the x, y and z coefficients of equation r, and B(r) holds its
        ' constant; an empty box counts as 0.
        If txt_X1.Text = "" Then array(1, 1) = 0 Else array(1, 1) = CDbl(txt_X1.Text)
        If txt_Y1.Text = "" Then array(1, 2) = 0 Else array(1, 2) = CDbl(txt_Y1.Text)
        If txt_Z1.Text = "" Then array(1, 3) = 0 Else array(1, 3) = CDbl(txt_Z1.Text)
        If txt_E1.Text = "" Then B(1) = 0 Else B(1) = CDbl(txt_E1.Text)

        If txt_X2.Text = "" Then array(2, 1) = 0 Else array(2, 1) = CDbl(txt_X2.Text)
        If txt_Y2.Text = "" Then array(2, 2) = 0 Else array(2, 2) = CDbl(txt_Y2.Text)
        If txt_Z2.Text = "" Then array(2, 3) = 0 Else array(2, 3) = CDbl(txt_Z2.Text)
        If txt_E2.Text = "" Then B(2) = 0 Else B(2) = CDbl(txt_E2.Text)

        If txt_X3.Text = "" Then array(3, 1) = 0 Else array(3, 1) = CDbl(txt_X3.Text)
        If txt_Y3.Text = "" Then array(3, 2) = 0 Else array(3, 2) = CDbl(txt_Y3.Text)
        If txt_Z3.Text = "" Then array(3, 3) = 0 Else array(3, 3) = CDbl(txt_Z3.Text)
        If txt_E3.Text = "" Then B(3) = 0 Else B(3) = CDbl(txt_E3.Text)

        ' Forward elimination: for each pivot column J (1 and 2), every row below the pivot loses
        ' a multiple of row J, so that column becomes zero under the pivot.
        For J = 1 To 2
            For I = J + 1 To 3
                ' If both the pivot and the entry below it are zero, a later row may still give the
                ' swap. After the last row no swap can help and the solve stops.
                If array(I, J) = 0 And array(J, J) = 0 Then
                    If I < 3 Then Continue For
                    MsgBox("Invalid or Inconplete set of equations")
                    Exit Sub
                End If
                ' A zero pivot with a nonzero entry below it is fixed by swapping whole rows J and
                ' I, constants included. For example, 0x+y+z=2 above x+y+z=3 trades places, so x
                ' can be eliminated.
                If array(J, J) = 0 Then
                    For K = 1 To 3
                        temp = array(I, K)
                        array(I, K) = array(J, K)
                        array(J, K) = temp
                    Next K
                    temp = B(I)
                    B(I) = B(J)
                    B(J) = temp
                End If
                ' The multiplier is the entry divided by the pivot. With pivot 2 and entry 4 it is
                ' 2, and subtracting twice row J makes array(I, J) zero; an entry that is already
                ' zero gives multiplier 0 and leaves the row unchanged.
                array2(I, J) = array(I, J) / array(J, J)
                For K = 1 To 3
                    array(I, K) = array(I, K) - array2(I, J) * array(J, K)
                Next K
                B(I) = B(I) - array2(I, J) * B(J)
            Next I
        Next J

        ' After elimination the matrix is upper triangular, so a zero in the last pivot means z
        ' cannot be found and no result is written.
        If array(3, 3) = 0 Then
            MsgBox("Invalid or Inconplete set of equations")
            Exit Sub
        End If
        X(3) = B(3) / array(3, 3)

        ' Back substitution from row 2 up to row 1: the already-solved unknowns to the right are
        ' summed and moved to the constant side, then divided by the row's pivot.
        For I = 2 To 1 Step -1
            Sum = 0
            For J = I + 1 To 3
                Sum = Sum + array(I, J) * X(J)
            Next J
            If array(I, I) = 0 Then
                MsgBox("Invalid or Inconplete set of equations")
                Exit Sub
            End If
            X(I) = (B(I) - Sum) / array(I, I)
        Next

        txt_RX.Text = X(1)
        txt_RY.Text = X(2)
        txt_RZ.Text = X(3)

    End Sub

    ''' <summary>
    ''' Cuts an int_width by int_height rectangle at (Top_X, Top_Y) out of srcBitmap into a new
    ''' bitmap. The size comes from the form fields, so each caller sets int_width and int_height
    ''' before calling. If anything throws, Copy is never assigned and the function returns Nothing.
    ''' </summary>
    Public Function Copy(ByVal srcBitmap As Bitmap, ByVal Top_X As Integer, ByVal Top_Y As Integer) As Bitmap
        'This function copies a part of the source bitmap

        Try
            Dim bmp_Part As Bitmap
            Dim src_Rect As New Rectangle(Top_X, Top_Y, int_width, int_height)
            bmp_Part = New Bitmap(int_width, int_height)
            Dim gr As Graphics = Graphics.FromImage(bmp_Part)
            gr.DrawImage(srcBitmap, 0, 0, src_Rect, GraphicsUnit.Pixel)
            gr.Dispose()
            Copy = bmp_Part
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Gives the form, Panel1 and Panel_Menu one shared back color; the Load handler calls it after
    ''' Create_Menu, because Panel_Menu must exist by then.
    ''' </summary>
    Public Sub apply_style(ByVal color1 As Color)
        'This function applies the skin color

        Panel1.BackColor = color1
        Me.BackColor = color1
        Panel_Menu.BackColor = color1

    End Sub

    ''' <summary>
    ''' Loads the normal and pressed bitmaps for the current skin, then creates the keypad. Each
    ''' button gets the same rectangle from both bitmaps as its normal and pressed images, and each
    ''' is wired to KeyPad_Click. Its Text is the command key that KeyPad_Click matches on.
    ''' </summary>
    Public Sub Create_Keypad()
        'This function creates the key pad buttons

        Dim LEFT_VALUE, TOP_VALUE As Integer
        Dim sFileName2 As Bitmap
        Dim sFileName3 As Bitmap

        If Curr_Skin = 0 Then
            sFileName2 = New Bitmap(AppPath() & "/Function.gif")
            sFileName3 = New Bitmap(AppPath() & "/FunctionPressed.gif")
        ElseIf Curr_Skin = 1 Then
            sFileName2 = New Bitmap(AppPath() & "/Function1.gif")
            sFileName3 = New Bitmap(AppPath() & "/FunctionPressed1.gif")
        End If

        ReDim btn_Keypad(27)

        ' Buttons 1 to 18 go on the form itself, while button 0, the list key, goes inside Panel1
        ' with the boxes.
        For i = 1 To 18
            btn_Keypad(i) = New PictureButton
            Me.Controls.Add(btn_Keypad(i))
            AddHandler btn_Keypad(i).Click, AddressOf KeyPad_Click
        Next

        btn_Keypad(0) = New PictureButton
        Panel1.Controls.Add(btn_Keypad(0))
        AddHandler btn_Keypad(0).Click, AddressOf KeyPad_Click

        ' The size must be set before the Copy calls below, since Copy reads int_width and
        ' int_height.
        int_height = 28
        int_width = 33
        Dim SRC_LEFT As Integer = 197
        Dim SRC_TOP As Integer = 457
        LEFT_VALUE = 204

        btn_Keypad(0).Visible = True
        btn_Keypad(0).Text = "_lst"
        btn_Keypad(0).Bounds = New Rectangle(LEFT_VALUE, 2, int_width, int_height)
        btn_Keypad(0).ForeColor = Drawing.Color.Black
        btn_Keypad(0).BackgroundImage = Copy(sFileName2, SRC_LEFT, SRC_TOP)
        btn_Keypad(0).PressedImage = Copy(sFileName3, SRC_LEFT, SRC_TOP)
        btn_Keypad(0).BringToFront()

        int_height = 26
        int_width = 52
        SRC_LEFT = 161
        SRC_TOP = 1
        LEFT_VALUE = 3
        TOP_VALUE = 161

        ' On screen the three command keys sit left to right at x = 3, 56 and 109. Their source
        ' tiles wrap once SRC_LEFT passes 200: 161 becomes 214 and wraps back to 161, so the tiles
        ' are read at (161,1), (161,28) and (161,55), stacked downward.
        For i = 1 To 3
            If SRC_LEFT > 200 Then
                SRC_LEFT = 161
                SRC_TOP = SRC_TOP + 27
            End If

            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = "btn_" & i
            btn_Keypad(i).Bounds = New Rectangle(LEFT_VALUE, TOP_VALUE, int_width, int_height)
            btn_Keypad(i).ForeColor = Drawing.Color.Black
            btn_Keypad(i).BackgroundImage = Copy(sFileName2, SRC_LEFT, SRC_TOP)
            btn_Keypad(i).PressedImage = Copy(sFileName3, SRC_LEFT, SRC_TOP)
            LEFT_VALUE = LEFT_VALUE + 53
            SRC_LEFT = SRC_LEFT + 53
        Next

        int_height = 26
        int_width = 38
        SRC_LEFT = 2
        SRC_TOP = 511
        LEFT_VALUE = 3
        TOP_VALUE = 188

        ' Twelve keys, 38 pixels wide on a 39-pixel step. The left edge runs 3, 42, ..., 198; the
        ' next step reaches 237, which wraps both source and screen. That gives two rows of six at
        ' y = 188 and 215, labelled "1" to "12" here until indexes 14 to 16 are renamed below.
        For i = 5 To 16
            If SRC_LEFT > 200 Then
                SRC_LEFT = 2
                SRC_TOP = SRC_TOP + 27
                LEFT_VALUE = 3
                TOP_VALUE = TOP_VALUE + 27
            End If

            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = CStr(i - 4)
            btn_Keypad(i).Bounds = New Rectangle(LEFT_VALUE, TOP_VALUE, int_width, int_height)
            btn_Keypad(i).ForeColor = Drawing.Color.Black
            btn_Keypad(i).BackgroundImage = Copy(sFileName2, SRC_LEFT, SRC_TOP)
            btn_Keypad(i).PressedImage = Copy(sFileName3, SRC_LEFT, SRC_TOP)
            SRC_LEFT = SRC_LEFT + 39
            LEFT_VALUE = LEFT_VALUE + 39
        Next

        int_height = 26
        int_width = 38
        SRC_LEFT = 162
        SRC_TOP = 266
        LEFT_VALUE = 160
        TOP_VALUE = 215

        ' Keys 17 and 18 are labelled "btn_13" and "btn_14", which match no case in KeyPad_Click.
        ' The Load handler hides them, and Set_Location_Solver_NumericPad moves them onto keys 15
        ' and 16.
        For i = 17 To 18
            btn_Keypad(i).Visible = True
            btn_Keypad(i).Text = "btn_" & (i - 4)
            btn_Keypad(i).Bounds = New Rectangle(LEFT_VALUE, TOP_VALUE, int_width, int_height)
            btn_Keypad(i).ForeColor = Drawing.Color.Black
            btn_Keypad(i).BackgroundImage = Copy(sFileName2, SRC_LEFT, SRC_TOP)
            btn_Keypad(i).PressedImage = Copy(sFileName3, SRC_LEFT, SRC_TOP)
            SRC_LEFT = SRC_LEFT + 39
            LEFT_VALUE = LEFT_VALUE + 39
        Next

        ' The menu key is cut from a different pair of skin bitmaps, so the bitmaps are switched
        ' before it is made.
        If Curr_Skin = 0 Then
            sFileName2 = New Bitmap(AppPath() & "/MxCalc_Potrait.gif")
            sFileName3 = New Bitmap(AppPath() & "/MxCalc_PotraitPressed.gif")
        ElseIf Curr_Skin = 1 Then
            sFileName2 = New Bitmap(AppPath() & "/MxCalc_Potrait1.gif")
            sFileName3 = New Bitmap(AppPath() & "/MxCalc_PotraitPressed1.gif")
        End If

        int_height = 26
        int_width = 73
        SRC_LEFT = 164
        SRC_TOP = 43
        LEFT_VALUE = 163

        btn_Keypad(4).Visible = True
        btn_Keypad(4).Text = "btn_Menu"
        btn_Keypad(4).Bounds = New Rectangle(LEFT_VALUE, 161, int_width, int_height)
        btn_Keypad(4).ForeColor = Drawing.Color.Black
        btn_Keypad(4).BackgroundImage = Copy(sFileName2, SRC_LEFT, SRC_TOP)
        btn_Keypad(4).PressedImage = Copy(sFileName3, SRC_LEFT, SRC_TOP)

        ' These labels come after the loop because KeyPad_Click matches "0", the local separator
        ' and "+/-" as text, while the loop gave these keys "10", "11" and "12".
        btn_Keypad(14).Text = "0"
        btn_Keypad(15).Text = decimalSeparator
        btn_Keypad(16).Text = "+/-"

    End Sub

    ''' <summary>
    ''' Dispatches on the button's Text. While the menu panel is visible, every key except the menu
    ''' key does nothing. Any exception, such as CDbl failing inside Calculate, is swallowed here.
    ''' </summary>
    Private Sub KeyPad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'code for key pad control click

        Try
            sound_play()
            Dim Ctrl As PictureButton = sender
            Select Case Ctrl.Text

                ' Menu images are cut only on the first opening; after that the panel is just
                ' repositioned and shown.
                Case "btn_Menu"
                    If bool_Menu = False Then
                        Load_buttons()
                    End If
                    Set_Location_Menu()
                    Panel_Menu.Visible = True
                    Exit Sub

                Case "btn_1" 'Enter
                    If Not Panel_Menu.Visible Then Calculate()
                    Exit Sub

                Case "btn_2"  'Clear All
                    If Not Panel_Menu.Visible Then
                        Clear()
                        txt_X1.Focus()
                    End If
                    Exit Sub

                Case "btn_3" 'Back
                    If Not Panel_Menu.Visible Then Delete()
                    Exit Sub

                Case "_lst"
                    If Not Panel_Menu.Visible Then
                        If lst_Functions.Visible Then
                            lst_Functions.Visible = False
                        Else
                            lst_Functions.Visible = True
                        End If
                    End If
                    Exit Sub

                ' The local decimal separator is matched as text at run time, the same value that
                ' Create_Keypad gave button 15.
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", decimalSeparator, "+/-"
                    If Not Panel_Menu.Visible Then Key_BoardClick(Ctrl.Text)
                    Exit Sub

            End Select

        Catch myerror As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Types into whichever TextBox in Panel1 has focus. The result boxes are excluded, so answers
    ''' cannot be edited from the keypad. Digits replace the current selection at the caret.
    ''' </summary>
    Sub Key_BoardClick(ByVal btn_text As String)
        'This function writes the user click to the text box

        Dim ctrl As Control
        Dim tmptxt As TextBox

        If txt_RX.Focused Or txt_RY.Focused Or txt_RZ.Focused Then
            Exit Sub
        End If

        For Each ctrl In Panel1.Controls
            If TypeOf ctrl Is TextBox And ctrl.Focused Then
                tmptxt = ctrl

                If btn_text = decimalSeparator Then
                    ' A separator is inserted only when the text holds none yet, so "3.1" cannot
                    ' become "3.1.4".
                    If InStr(tmptxt.Text, decimalSeparator, CompareMethod.Binary) <= 0 Then
                        tmptxt.SelectedText = btn_text
                    End If

                ElseIf btn_text = "+/-" Then
                    ' Any "-" in the text counts as a sign and is taken off by dropping the first
                    ' character; otherwise one is put in front. So "12" becomes "-12" and back to
                    ' "12", with the caret moved to the end each time.
                    If InStr(tmptxt.Text, "-", CompareMethod.Binary) Then
                        tmptxt.Text = tmptxt.Text.Substring(1)
                        tmptxt.Select(tmptxt.Text.Length, 0)
                    Else
                        tmptxt.Text = "-" & tmptxt.Text
                        tmptxt.Select(tmptxt.Text.Length, 0)
                    End If
                Else
                    tmptxt.SelectedText = btn_text
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Backspace for the focused input box. It removes the character before the caret, so "123"
    ''' with the caret at 3 becomes "12". With the caret at the start it removes the character after
    ''' it. Result boxes are left alone.
    ''' </summary>
    Public Sub Delete()

        Dim ctrl As Control
        Dim tmptxt As TextBox

        If txt_RX.Focused Or txt_RY.Focused Or txt_RZ.Focused Then
            Exit Sub
        End If

        For Each ctrl In Panel1.Controls
            If TypeOf ctrl Is TextBox And ctrl.Focused Then
                tmptxt = ctrl
                If tmptxt.SelectionStart > 0 Then
                    tmptxt.Select(tmptxt.SelectionStart - 1, 1)
                    tmptxt.SelectedText = ""

                ElseIf tmptxt.Text.Length > 0 Then
                    tmptxt.Select(tmptxt.SelectionStart, 1)
                    tmptxt.SelectedText = ""
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Order matters here. The keypad and menu must exist before apply_style and the layout code
    ''' touch them. The saved type is selected after layout; while last_category is still -1, the
    ''' selection handler loads that type's values without saving anything first.
    ''' </summary>
    Private Sub Equation_Solver_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Code to execute when form loaded

        Create_Keypad()  'Create Key pad
        Create_Menu()    'Create menu

        Select Case Curr_Skin

            Case 0  'Skin 1
                apply_style(Color.FromArgb(82, 118, 135))
            Case 1  'Skin 2
                apply_style(Color.FromArgb(128, 128, 128))
        End Select

        ' A 240-wide, 294-high or a 320-wide, 214-high window counts as Device_Type 1 in a normal
        ' window. The three sizes near 240 by 240 count as Device_Type 2 and are maximised. Any
        ' other size leaves Device_Type as it was and skips Load_Images.
        If (Me.Height = 294 And Me.Width = 240) Or (Me.Height = 214 And Me.Width = 320) Then  'Check if device is potrait
            Me.WindowState = FormWindowState.Normal
            Device_Type = 1
            Load_Images()
        Else
            If (Me.Height = 240 And Me.Width = 240) Or (Me.Height = 240 And Me.Width = 214) Or (Me.Height = 214 And Me.Width = 240) Then 'Check if device is landscape
                Me.WindowState = FormWindowState.Maximized
                Device_Type = 2
                Load_Images()
            End If
        End If

        ' The separator and sign keys stay in use, while their twins 17 and 18 are hidden.
        Panel1.Visible = True
        btn_Keypad(15).Visible = True
        btn_Keypad(16).Visible = True
        btn_Keypad(17).Visible = False
        btn_Keypad(18).Visible = False

        ' Setting the index raises SelectedIndexChanged when it changes the selection, which shows
        ' the saved type and reloads its boxes.
        lst_Functions.SelectedIndex = CInt(clsXML.Read_XML("\" & "MxCalcData.xml", "SOLVER", "type"))

        txt_X1.Focus()
        txt_X1.Select(txt_X1.Text.Length, 0)

        ' Set last, so Resize events raised while loading are ignored.
        bool_Initialize = True

    End Sub

    ''' <summary>
    ''' Sets bool_Ptrt from the screen's shape and lays out the keypad. On a square screen bool_Ptrt
    ''' keeps its previous value.
    ''' </summary>
    Sub Load_Images()
        'This function loads the key pad images

        Try
            If (Screen.PrimaryScreen.Bounds.Width > Screen.PrimaryScreen.Bounds.Height) Then 'If device is not potrait
                bool_Ptrt = False
                Set_Location_Solver_NumericPad()
            Else  'if device is potrait
                If Screen.PrimaryScreen.Bounds.Width < Screen.PrimaryScreen.Bounds.Height Then
                    bool_Ptrt = True
                    Set_Location_Solver_NumericPad()

                Else
                    Set_Location_Solver_NumericPad()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Repositions the digit keys for the current Device_Type and orientation. In each case, keys
    ''' 17 and 18 are placed exactly on keys 15 and 16. Any other Device_Type moves nothing.
    ''' </summary>
    Private Sub Set_Location_Solver_NumericPad()
        'This function rearranges the buttons according to the screen orintation

        Dim left_valu, top_valu, i As Integer

        Select Case Device_Type

            Case 1 'Orintation potrait
                If bool_Ptrt Then
                    left_valu = 3
                    top_valu = 188
                    For i = 5 To 16
                        ' The left edge wraps once it passes 234: 3, 42, ..., 198, then 237 wraps,
                        ' giving two rows of six keys.
                        If left_valu > 234 Then
                            left_valu = 3
                            top_valu = top_valu + 27
                        End If
                        btn_Keypad(i).Top = top_valu
                        btn_Keypad(i).Left = left_valu
                        left_valu = left_valu + 39
                    Next

                    btn_Keypad(17).Top = btn_Keypad(15).Top
                    btn_Keypad(17).Left = btn_Keypad(15).Left

                    btn_Keypad(18).Top = btn_Keypad(16).Top
                    btn_Keypad(18).Left = btn_Keypad(16).Left

                Else

                    ' In the non-portrait layout the wrap at 282 allows only x = 240 and 279, so
                    ' the twelve keys form six rows of two, 28 pixels apart, starting at y = 20.
                    left_valu = 240
                    top_valu = 20

                    For i = 5 To 16
                        If left_valu > 282 Then
                            left_valu = 240
                            top_valu = top_valu + 28
                        End If
                        btn_Keypad(i).Top = top_valu
                        btn_Keypad(i).Left = left_valu
                        left_valu = left_valu + 39
                    Next

                    btn_Keypad(17).Top = btn_Keypad(15).Top
                    btn_Keypad(17).Left = btn_Keypad(15).Left

                    btn_Keypad(18).Top = btn_Keypad(16).Top
                    btn_Keypad(18).Left = btn_Keypad(16).Left

                End If

            ' The Device_Type 2 layout also moves the three command keys and the menu key up to y
            ' = 159, and starts the digit grid at y = 186.
            Case 2 'Orintation Landscape
                left_valu = 3
                top_valu = 159
                For i = 1 To 3
                    btn_Keypad(i).Top = top_valu
                    btn_Keypad(i).Left = left_valu
                    left_valu = left_valu + 53
                Next

                top_valu = 159
                left_valu = 163
                btn_Keypad(4).Top = top_valu
                btn_Keypad(4).Left = left_valu

                left_valu = 3
                top_valu = 186

                For i = 5 To 16
                    If left_valu > 234 Then
                        left_valu = 3
                        top_valu = top_valu + 27
                    End If
                    btn_Keypad(i).Top = top_valu
                    btn_Keypad(i).Left = left_valu
                    left_valu = left_valu + 39
                Next

                btn_Keypad(17).Top = btn_Keypad(15).Top
                btn_Keypad(17).Left = btn_Keypad(15).Left

                btn_Keypad(18).Top = btn_Keypad(16).Top
                btn_Keypad(18).Left = btn_Keypad(16).Left

        End Select
    End Sub

    ''' <summary>
    ''' Creates a fresh Panel_Menu of 230 by 200 and 23 empty buttons, all wired to Menu_Click.
    ''' Their text, images and bounds wait for Load_buttons, so until then the hidden panel holds
    ''' only blank buttons.
    ''' </summary>
    Sub Create_Menu()
        'Crstes the menu panel

        Panel_Menu = New Panel
        Panel_Menu.Bounds = New Rectangle(1, 2, 230, 200)
        Me.Controls.Add(Panel_Menu)
        Panel_Menu.BringToFront()

        Dim count As Integer = 0

        ReDim Menubtn(22)

        For count = 0 To 22
            Menubtn(count) = New PictureButton
            Panel_Menu.Controls.Add(Menubtn(count))

            AddHandler Menubtn(count).Click, AddressOf Menu_Click
        Next

        Panel_Menu.Visible = False

    End Sub

    ''' <summary>
    ''' Cuts each menu button's images from the same position as the button on the panel, so each
    ''' skin bitmap is a picture of the whole menu. Pages 0 to 8 and 14 to 22 use 77-by-50 tiles;
    ''' the left edge goes 0, 77, 154 and then 231 wraps, giving three rows of three.
    ''' </summary>
    Sub Load_buttons()
        'This function loads the buttons in the menu

        Dim count As Integer
        Dim LEFT_VALUE As Integer
        Dim TOP_VALUE As Integer
        Dim str_name As String
        Dim sFileName2 As Bitmap
        Dim sFileName3 As Bitmap

        If Curr_Skin = 0 Then
            sFileName2 = New Bitmap(AppPath & "/Menu.gif")
            sFileName3 = New Bitmap(AppPath & "/Menu_Pressed.gif")
        ElseIf Curr_Skin = 1 Then
            sFileName2 = New Bitmap(AppPath & "/Menu1.gif")
            sFileName3 = New Bitmap(AppPath & "/Menu_Pressed1.gif")
        End If

        int_height = 50
        int_width = 77
        LEFT_VALUE = 0
        TOP_VALUE = 0
        str_name = "Menu_"

        For count = 0 To 8
            If LEFT_VALUE > 230 Then
                LEFT_VALUE = 0
                TOP_VALUE = TOP_VALUE + 50
            End If

            Menubtn(count).Visible = True
            Menubtn(count).Text = str_name & count
            Menubtn(count).Bounds = New Rectangle(LEFT_VALUE, TOP_VALUE, int_width, int_height)
            Menubtn(count).ForeColor = Drawing.Color.Black
            Menubtn(count).BackgroundImage = Copy(sFileName2, LEFT_VALUE, TOP_VALUE)
            Menubtn(count).PressedImage = Copy(sFileName3, LEFT_VALUE, TOP_VALUE)
            LEFT_VALUE = LEFT_VALUE + 77

        Next

        int_height = 50
        int_width = 36
        LEFT_VALUE = 0
        TOP_VALUE = 150

        ' Bottom row at y = 150. Keys 9 and 10 sit at x = 0 and 36. When count reaches 11, the
        ' loop counter is pushed to 12 and 86 pixels are skipped, putting 12 at 158 and 13 at 194.
        ' That leaves the gap at 72 to 158 for the wider key 11 placed below.
        For count = 9 To 13
            If count = 11 Then
                count = count + 1
                LEFT_VALUE = LEFT_VALUE + 86
            End If

            Menubtn(count).Visible = True
            Menubtn(count).Text = str_name & count
            Menubtn(count).Bounds = New Rectangle(LEFT_VALUE, TOP_VALUE, int_width, int_height)
            Menubtn(count).ForeColor = Drawing.Color.Black
            Menubtn(count).BackgroundImage = Copy(sFileName2, LEFT_VALUE, TOP_VALUE)
            Menubtn(count).PressedImage = Copy(sFileName3, LEFT_VALUE, TOP_VALUE)
            LEFT_VALUE = LEFT_VALUE + 36

        Next

        int_height = 50
        int_width = 86
        LEFT_VALUE = 72
        TOP_VALUE = 150

        Menubtn(11).Visible = True
        Menubtn(11).Text = str_name & 11
        Menubtn(11).Bounds = New Rectangle(LEFT_VALUE, TOP_VALUE, int_width, int_height)
        Menubtn(11).ForeColor = Drawing.Color.Black
        Menubtn(11).BackgroundImage = Copy(sFileName2, LEFT_VALUE, TOP_VALUE)
        Menubtn(11).PressedImage = Copy(sFileName3, LEFT_VALUE, TOP_VALUE)

        If Curr_Skin = 0 Then
            sFileName2 = New Bitmap(AppPath & "/MenuNext.gif")
            sFileName3 = New Bitmap(AppPath & "/MenuNext_Pressed.gif")
        ElseIf Curr_Skin = 1 Then
            sFileName2 = New Bitmap(AppPath & "/MenuNext1.gif")
            sFileName3 = New Bitmap(AppPath & "/MenuNext_Pressed1.gif")
        End If

        int_height = 50
        int_width = 77
        LEFT_VALUE = 0
        TOP_VALUE = 0

        ' The second page is cut from the "MenuNext" bitmaps over the same three-by-three grid. It
        ' stays hidden until the Menu_11 key swaps the pages.
        For count = 14 To 22
            If LEFT_VALUE > 230 Then
                LEFT_VALUE = 0
                TOP_VALUE = TOP_VALUE + 50
            End If

            Menubtn(count).Visible = False
            Menubtn(count).Text = str_name & count
            Menubtn(count).Bounds = New Rectangle(LEFT_VALUE, TOP_VALUE, int_width, int_height)
            Menubtn(count).ForeColor = Drawing.Color.Black
            Menubtn(count).BackgroundImage = Copy(sFileName2, LEFT_VALUE, TOP_VALUE)
            Menubtn(count).PressedImage = Copy(sFileName3, LEFT_VALUE, TOP_VALUE)

            LEFT_VALUE = LEFT_VALUE + 77
        Next

        bool_Menu = True

        Panel_Menu.Visible = False
    End Sub

    ''' <summary>
    ''' Menu choices that switch calculator mode set the shared Category and bool_EqSolve, show
    ''' obj_main1, then set bool_close before Me.Close. That way the Closing handler saves the boxes
    ''' but leaves obj_main1 open. Preferences and Register only hide this form.
    ''' </summary>
    Private Sub Menu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            sound_play()

            Dim Ctrl As PictureButton = sender

            Select Case Ctrl.Text

                Case "Menu_0"  'Standald calculator

                    Category = 1

                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_1"  'Graph plotting

                    Category = 2
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_2"  'Statistics

                    Category = 3
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_3"  'Matrix

                    Category = 5
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_4"  'Unit Converter

                    Category = 4
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_5"  'Base Converter

                    Category = 6
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_7"   'Temprature Converter

                    Category = 7
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_close = True
                    Me.Close()
                    obj_main1.txt_From.Focus()
                    obj_main1.txt_From.Select(obj_main1.txt_From.Text.Length, 0)
                    Exit Sub

                Case "Menu_6"  'Currency converter 

                    bool_EqSolve = False
                    FuncClass.mnu_Currency_Click()
                    bool_close = True
                    Me.Close()
                    Exit Sub

                ' Menu_8 has no statements and no Exit Sub, so it goes on to hide the panel after
                ' the Select.
                Case "Menu_8"

                Case "Menu_14"   'Date and Time calculator

                    bool_EqSolve = False
                    FuncClass.mnu_DateTime_Click()
                    bool_close = True
                    Me.Close()
                    Exit Sub

                Case "Menu_15"   'Equation solver

                    Category = 11
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub

                Case "Menu_16"  'Complex number

                    Category = 13
                    bool_EqSolve = True
                    obj_main1.Show()
                    bool_close = True
                    Me.Close()
                    obj_main1.txt_focus()
                    Exit Sub

                ' The form is hidden rather than closed, so Closing does not run and bool_close
                ' keeps its value.
                Case "Menu_9"    'Preferences
                    FuncClass.mnu_Preferences_Click()
                    Panel_Menu.Visible = False
                    Me.Hide()
                    Exit Sub

                Case "Menu_10"   'Register
                    FuncClass.mnu_register_Click()
                    Panel_Menu.Visible = False
                    Me.Hide()
                    Exit Sub

                ' Menubtn(0)'s visibility tells which page is showing; the two pages are swapped
                ' by hiding one set of nine buttons and showing the other.
                Case "Menu_11"  'Next
                    If Menubtn(0).Visible Then 'First menu shown
                        For i = 0 To 8
                            Menubtn(i).Visible = False
                        Next
                        For i = 14 To 22
                            Menubtn(i).Visible = True
                        Next
                    Else
                        For i = 0 To 8  'Second menu shown
                            Menubtn(i).Visible = True
                        Next
                        For i = 14 To 22
                            Menubtn(i).Visible = False
                        Next
                    End If
                    Exit Sub

                Case "Menu_12"  'Help
                    Help()
                    Panel_Menu.Visible = False
                    Exit Sub

                Case "Menu_13"  'Minimize
                    Panel_Menu.Visible = False
                    ' The window handle is looked up by the form's title text, so the lookup
                    ' depends on that title.
                    Dim hwnd As IntPtr = FindWindow(Nothing, Me.Text)
                    ' The window is found by its title.
                    ShowWindow(hwnd, SW_MINIMIZE)
                    Exit Sub

                Case Else
                    Exit Sub

            End Select
            ' Reached only by a choice that does not exit earlier, which here is Menu_8.
            Panel_Menu.Visible = False

        Catch myerror As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Relayout happens only after loading has finished, and only for the two Device_Type 1 window
    ''' sizes. It re-reads the screen's shape into bool_Ptrt; a square screen changes nothing.
    ''' </summary>
    Private Sub Equation_Solver_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'Resize event procedure

        Try
            If Not bool_Initialize Then Exit Sub

            If (Me.Height = 294 And Me.Width = 240) Or (Me.Height = 214 And Me.Width = 320) Then 'Check if orintation is potrait
                If (Screen.PrimaryScreen.Bounds.Width > Screen.PrimaryScreen.Bounds.Height) Then 'Check if orintation is not potrait
                    bool_Ptrt = False
                    Set_Location_Solver_NumericPad()
                Else
                    If Screen.PrimaryScreen.Bounds.Width < Screen.PrimaryScreen.Bounds.Height Then
                        bool_Ptrt = True
                        Set_Location_Solver_NumericPad()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Paints the title text straight onto the form, outside Panel1, at a position chosen by
    ''' bool_Ptrt. A strip in the form's back color is filled first, under the lower title.
    ''' </summary>
    Private Sub Equation_Solver_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        'Paint event procedure

        Dim font As New Font("Arial", 14, FontStyle.Bold)
        Dim font2 As New Font("Arial", 12, FontStyle.Bold)

        Dim brsh_bg As New SolidBrush(Me.BackColor)

        With e.Graphics

            .FillRectangle(brsh_bg, 27, 253, 184, 28)

            If bool_Ptrt Then
                .DrawString("Equation Solver", font, New SolidBrush(Color.FromArgb(128, 128, 128)), 40, 255)
                ' This second title is drawn with the background brush, in the same color as the
                ' form.
                .DrawString("Equation Solver", font2, brsh_bg, 55, 191)
            Else
                .DrawString("Equation Solver", font2, New SolidBrush(Color.FromArgb(128, 128, 128)), 85, 191)
            End If

        End With

        brsh_bg.Dispose()

    End Sub

    ''' <summary>
    ''' Moves the menu panel for Device_Type and, under Device_Type 1, for bool_Ptrt. Other
    ''' Device_Type values leave it where it was.
    ''' </summary>
    Private Sub Set_Location_Menu()
        'This function set location to the menu panel according to the skin screen orintation

        Try
            Select Case Device_Type
                Case 1    'Menu for potrait skin
                    If bool_Ptrt Then
                        Panel_Menu.Top = 43
                        Panel_Menu.Left = 5
                    Else                             'Menu for non-potrait skin
                        Panel_Menu.Top = 1
                        Panel_Menu.Left = 2
                    End If
                Case 2
                    Panel_Menu.Top = 38
                    Panel_Menu.Left = 6

            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws a two-pixel frame near the top of Panel1 and two white double lines across it.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

        Try
            Dim pen1 As New Pen(Color.FromArgb(197, 240, 123))
            With e.Graphics
                .DrawRectangle(pen1, 2, 4, 198, 22)
                .DrawRectangle(pen1, 3, 5, 196, 20)
                pen1.Color = Color.White
                .DrawLine(pen1, 3, 120, 235, 120)
                .DrawLine(pen1, 3, 121, 235, 121)
                .DrawLine(pen1, 3, 148, 235, 148)
                .DrawLine(pen1, 3, 149, 235, 149)
            End With
            pen1.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Saves the boxes of the current type so they reload next time. When the close did not come
    ''' from a menu choice, obj_main1 is closed too.
    ''' </summary>
    Private Sub Equation_Solver_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Closing event procedure

        Save_Data_Solver()

        If bool_close = False Then
            obj_main1.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only Up and Down are handled; each sets the shared Category before handing control to
    ''' Menu_Click with no sender button.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        'Navigation using keyboard

        Select Case e.KeyData
            Case Keys.Up 'Up
                Category = 10
                Menu_Click(Nothing, e)
            Case Keys.Down 'Down
                Category = 7
                Menu_Click(Nothing, e)
        End Select

    End Sub

End Class
