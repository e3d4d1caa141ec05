''' <summary>
''' A skinned key. It shows its BackgroundImage, or PressedImage while the mouse button is held on
''' it, unscaled at (0,0); either may be Nothing. Its Text is the command id that the Click handlers
''' dispatch on ("MENU", "Menu_3", "7") and is not painted: the key's label is in the skin.
''' </summary>
Public Class PictureButton
    Inherits Control
    Private m_Pressed As Boolean
    Public PressedImage As Image

    ''' <summary>
    ''' A tap leaves the focus where it was: _DeleteMatrix reads C1FlexGrid3.Focused.
    ''' </summary>
    Public Sub New()
        SetStyle(ControlStyles.Selectable, False)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        m_Pressed = True
        Refresh()
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' The key is drawn released again before Click is raised.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        m_Pressed = False
        Refresh()
        MyBase.OnClick(e)
    End Sub

    ''' <summary>
    ''' Released away from the key, there is no Click.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        m_Pressed = False
        Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        e.Graphics.Clear(BackColor)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim img As Image = BackgroundImage
        If m_Pressed Then img = PressedImage
        If Not img Is Nothing Then e.Graphics.DrawImage(img, 0, 0, img.Width, img.Height)
        MyBase.OnPaint(e)
    End Sub
End Class
