Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports C1.Win.C1FlexGrid
Imports Calc = MxCalcSE.MxCalcSE

''' <summary>
''' Runs the main window at the portrait work area and works it as a user does: taps reach keys,
''' pictures, buttons, lists and grid cells as mouse messages, so the focus moves as it would.
''' Message boxes are answered by DialogHelper; MxCalcData.xml is put back after each test.
''' </summary>
Public MustInherit Class MainFormDriver
    Implements IDisposable

    Private ReadOnly data As String = Path.Combine(Path.GetDirectoryName(GetType(Calc).Assembly.Location), "MxCalcData.xml")
    Private ReadOnly saved As String = File.ReadAllText(data)
    Protected ReadOnly dialogs As New DialogHelper()
    Protected f As Calc
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    Public Sub New()
        Start()
    End Sub

    ''' <summary>
    ''' Starts the program's window as the device shell gives it (the work area, no border), with the
    ''' data of the modes as a new process has it.
    ''' </summary>
    Protected Sub Start()
        Dim module2 As Type = GetType(Calc).Assembly.GetType("MxCalcSE.Module2")
        For Each name As String In {"Matrix1", "Result_Matrix", "stack_stats", "Val_N", "Last_N"}
            module2.GetField(name).SetValue(Nothing, Nothing)
        Next
        f = New Calc With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual, .Size = New Size(240, 294)}
        f.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f.Dispose()
        dialogs.Dispose()
        File.WriteAllText(data, saved)
    End Sub

    ''' <summary>A control of the form by its field name (the designer names none).</summary>
    Protected Function Ctl(ByVal name As String) As Control
        Return GetType(Calc).GetProperty(name, Flags).GetValue(f)
    End Function

    Protected Function Grid(ByVal name As String) As C1FlexGrid
        Return Ctl(name)
    End Function

    ''' <summary>Taps, in order, the visible keys with these command ids or the controls with these field names.</summary>
    Protected Sub Press(ByVal keys As String)
        For Each key As String In keys.Split(" "c)
            Dim c As Control = FindKey(f, key)
            If c Is Nothing AndAlso GetType(Calc).GetProperty(key, Flags) IsNot Nothing Then c = Ctl(key)
            Assert.True(c IsNot Nothing AndAlso c.Visible, "no visible key " & key)
            Click(c, New Point(2, 2))
        Next
    End Sub

    ''' <summary>Taps a grid cell, after the double-click time has passed since the last tap.</summary>
    Protected Sub Tap(ByVal g As C1FlexGrid, ByVal row As Integer, ByVal col As Integer)
        Threading.Thread.Sleep(510)
        Dim r As Rectangle = g.GetCellRect(row, col)
        Click(g, New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
    End Sub

    ''' <summary>Taps the item with this text in a list.</summary>
    Protected Sub Pick(ByVal list As ListBox, ByVal item As String)
        Dim r As Rectangle = list.GetItemRectangle(list.FindStringExact(item))
        Click(list, New Point(r.X + 2, r.Y + 2))
    End Sub

    Private Sub Click(ByVal c As Control, ByVal pt As Point)
        Dim wndProc As MethodInfo = GetType(Control).GetMethod("WndProc", Flags)
        For Each msg As Integer In {&H201, &H202}  ' left button down, up
            wndProc.Invoke(c, New Object() {Message.Create(c.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr(pt.Y * 65536 + pt.X))})
        Next
        Application.DoEvents()
    End Sub

    ' The visible key with this command id, the innermost first (the pads lie over the keypad).
    Private Function FindKey(ByVal parent As Control, ByVal key As String) As Control
        For Each c As Control In parent.Controls
            If Not c.Visible Then Continue For
            Dim inner As Control = FindKey(c, key)
            If inner IsNot Nothing Then Return inner
            If TypeOf c Is PictureButton And c.Text = key Then Return c
        Next
        Return Nothing
    End Function

    ''' <summary>The cells of a grid from a first row and column on, as text: "1 2 | 3 4".</summary>
    Protected Function Cells(ByVal g As C1FlexGrid, ByVal firstRow As Integer, ByVal firstCol As Integer) As String
        Dim rows As New List(Of String)
        For r As Integer = firstRow To g.Rows.Count - 1
            Dim row As New List(Of String)
            For c As Integer = firstCol To g.Cols.Count - 1
                row.Add(CStr(g(r, c)))
            Next
            rows.Add(String.Join(" ", row))
        Next
        Return String.Join(" | ", rows)
    End Function

    Protected Function Answer() As String
        Return Ctl("lbl_Answer").Text
    End Function
End Class
