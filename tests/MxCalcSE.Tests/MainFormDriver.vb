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

    Protected Shared ReadOnly Dir As String = Path.GetDirectoryName(GetType(Calc).Assembly.Location)
    Private Shared ReadOnly Module2 As Type = GetType(Calc).Assembly.GetType("MxCalcSE.Module2")
    Private ReadOnly data As String = Path.Combine(Dir, "MxCalcData.xml")
    Private ReadOnly saved As String = File.ReadAllText(data)
    Protected ReadOnly dialogs As New DialogHelper()
    Protected f As Calc
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    Public Sub New()
        Start()
    End Sub

    ''' <summary>
    ''' Starts the program's window as FuncClass does (obj_main1, fitted to the work area), with the
    ''' data of the modes as a new process has it.
    ''' </summary>
    Protected Sub Start()
        For Each name As String In {"Matrix1", "Result_Matrix", "stack_stats", "Val_N", "Last_N"}
            Global_(name) = Nothing
        Next
        f = New Calc()
        Global_("obj_main1") = f
        Module2.GetMethod("Fit_WorkArea").Invoke(Nothing, {f})
        f.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Closes the window, which saves, and starts it again.</summary>
    Protected Sub Restart()
        f.Close()
        f.Dispose()
        Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f.Dispose()
        dialogs.Dispose()
        File.WriteAllText(data, saved)
        Global_("Curr_Skin") = 0
    End Sub

    ''' <summary>A field of the program's module (Module2).</summary>
    Protected Shared Property Global_(ByVal name As String) As Object
        Get
            Return Module2.GetField(name).GetValue(Nothing)
        End Get
        Set(ByVal value As Object)
            Module2.GetField(name).SetValue(Nothing, value)
        End Set
    End Property

    ''' <summary>A control of the form by its field name (the designer names none).</summary>
    Protected Function Ctl(ByVal name As String) As Control
        Return Ctl(f, name)
    End Function

    Protected Shared Function Ctl(ByVal owner As Control, ByVal name As String) As Control
        Return owner.GetType().GetProperty(name, Flags).GetValue(owner)
    End Function

    Protected Function Grid(ByVal name As String) As C1FlexGrid
        Return Ctl(name)
    End Function

    Protected Sub Press(ByVal keys As String)
        Press(f, keys)
    End Sub

    ''' <summary>Taps, in order, the visible keys with these command ids or the controls with these field names, on owner.</summary>
    Protected Sub Press(ByVal owner As Control, ByVal keys As String)
        For Each key As String In keys.Split(" "c)
            Dim c As Control = FindKey(owner, key)
            If c Is Nothing AndAlso owner.GetType().GetProperty(key, Flags) IsNot Nothing Then c = Ctl(owner, key)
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
    Protected Function FindKey(ByVal parent As Control, ByVal key As String) As Control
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
