Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection

''' <summary>
''' Answers the message boxes that the program and the grid show (evaluation notice, licence
''' notice) as a user would: a Forms timer on the test's thread finds the open message box and
''' clicks its OK button, or its first button. Seen keeps the texts of the boxes answered, in order.
''' Create it on the thread that then runs the forms; dispose it after.
''' </summary>
Public Class DialogHelper
    Implements IDisposable
    Public ReadOnly Seen As New List(Of String)
    Private WithEvents m_Timer As New Timer With {.Interval = 200}

    Public Sub New()
        m_Timer.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            ' Mono's message box form keeps its text in msgbox_text and draws it itself.
            If f.GetType().Name <> "MessageBoxForm" Then Continue For
            Seen.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
            Dim buttons = f.Controls.OfType(Of Button)()
            Dim ok As Button = buttons.FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK)
            If ok Is Nothing Then ok = buttons.First()
            ok.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
    End Sub
End Class
