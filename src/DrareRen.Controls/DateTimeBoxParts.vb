Partial Public Class DateTimeBox

    'AMPM label event types
    Public Delegate Sub AMPMClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Each AM/PM delegate takes a sender and event args and returns nothing, so one handler method
    ''' can match any of these plain EventArgs signatures.
    ''' </summary>
    Public Delegate Sub AMPMDoubleClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AMPMEnterEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AMPMGotFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AMPMLeaveEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AMPMLostFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' The mouse delegates take MouseEventArgs, which carries the button, click count and pointer
    ''' position.
    ''' </summary>
    Public Delegate Sub AMPMMouseDownEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub AMPMMouseEnterEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AMPMMouseHoverEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AMPMMouseLeaveEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AMPMMouseMoveEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub AMPMMouseUpEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)

    'Box event types
    Public Delegate Sub ClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' The box delegates repeat the AM/PM set and add wheel, value, key, layout and validation
    ''' events.
    ''' </summary>
    Public Delegate Sub DoubleClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub boxEnterEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub GotFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub LeaveEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub LostFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub MouseDownEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub MouseEnterEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub MouseHoverEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub MouseLeaveEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub MouseMoveEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub MouseUpEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    ''' <summary>
    ''' MouseWheel takes MouseEventArgs, so a handler reads the wheel step from its Delta.
    ''' </summary>
    Public Delegate Sub MouseWheelEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    ''' <summary>
    ''' ValueChanged carries plain EventArgs with no old or new value, so a handler must read the
    ''' current value from the sender.
    ''' </summary>
    Public Delegate Sub ValueChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Invalidated takes InvalidateEventArgs, which gives the rectangle that needs repainting.
    ''' </summary>
    Public Delegate Sub InvalidatedEventHandler(ByVal sender As Object, ByVal e As InvalidateEventArgs)
    ''' <summary>
    ''' KeyDown and KeyUp take KeyEventArgs, which has the key code, modifiers and a Handled flag.
    ''' </summary>
    Public Delegate Sub KeyDownEventHandler(ByVal sender As Object, ByVal e As KeyEventArgs)
    Public Delegate Sub KeyUpEventHandler(ByVal sender As Object, ByVal e As KeyEventArgs)
    Public Delegate Sub MoveEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub RightToLeftChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub ValidatedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub VisibleChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' The date-picker button. While Clicked is True, that is while the calendar is open, it is
    ''' drawn pressed.
    ''' </summary>
    Private Class DataGridBtn
        Inherits Button

        ''' <summary>
        ''' m_Clicked is changed only through Clicked, so every change is followed by a repaint.
        ''' </summary>
        Private m_Clicked As Boolean

        Public Property Clicked() As Boolean
            Get
                Return m_Clicked
            End Get
            Set(ByVal value As Boolean)
                m_Clicked = value
                ' Invalidate queues a repaint, so the sunken border shows or goes away as soon as
                ' the flag changes rather than at the next unrelated paint.
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ' The normal button is painted first so the border can be drawn on top of it.
            MyBase.OnPaint(e)
            If m_Clicked Then
                ' A sunken 3D border over the whole client area makes the button look held down.
                ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.Sunken)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The picker button's pictures as GIF data in Base64 strings: gif0 up, gif2 pressed. The art
    ''' is missing, so both are blank 15x15 placeholders.
    ''' </summary>
    Private Class images
        Public gif0 As String = "R0lGODlhDwAPAPAAAAAAAAAAACH5BAEAAAAALAAAAAAPAA8AAAINhI+py+0Po5y02otnAQA7"
        ''' <summary>
        ''' gif0 and gif2 are instance fields, so an images object must be created to read them or
        ''' to call StringImage.
        ''' </summary>
        Public gif2 As String = "R0lGODlhDwAPAPAAAAAAAAAAACH5BAEAAAAALAAAAAAPAA8AAAINhI+py+0Po5y02otnAQA7"

        Public Function StringImage(ByVal data As String) As Image
            ' The Base64 text is turned into bytes and loaded from a memory stream. Text that is
            ' not valid Base64 makes Convert.FromBase64String throw. The stream is left open, and
            ' Image.FromStream needs that for as long as the image is in use.
            Return Image.FromStream(New System.IO.MemoryStream(Convert.FromBase64String(data)))
        End Function
    End Class

End Class
