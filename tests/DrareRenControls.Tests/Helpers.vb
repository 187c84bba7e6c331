Imports System.Globalization
Imports System.Threading

Module Helpers

    Public Const WM_CHAR As Integer = &H102
    Public Const WM_SYSCHAR As Integer = &H106

    ' Calls a protected member of a control, as Windows Forms does.
    Function CallProtected(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ' Sends a window message to the control's own window procedure.
    Sub Send(ByVal c As Control, ByVal msg As Integer, ByVal wParam As Integer, Optional ByVal lParam As Integer = 0)
        CallProtected(c, "WndProc", Message.Create(c.Handle, msg, New IntPtr(wParam), New IntPtr(lParam)))
    End Sub

    Sub TypeText(ByVal c As Control, ByVal text As String)
        For Each ch As Char In text
            Send(c, WM_CHAR, AscW(ch))
        Next
    End Sub

    ' Presses Alt with the key while the control has the focus: the form looks for the mnemonic.
    Sub PressAlt(ByVal c As Control, ByVal ch As Char)
        c.PreProcessMessage(Message.Create(c.Handle, WM_SYSCHAR, New IntPtr(AscW(ch)), IntPtr.Zero))
    End Sub

    ' The empty value's short date and App's label follow the current culture.
    Sub UseUSCulture()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
    End Sub

    ' A culture with other month names and a 24-hour clock.
    Sub UseGermanCulture()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
    End Sub

    ' Types into an emptied box and returns what it then shows.
    Function TypedInto(ByVal box As TextBox, ByVal keys As String) As String
        box.Text = ""
        TypeText(box, keys)
        Return box.Text
    End Function

    ' Gives the box a text, as if typed, and moves the focus on to another control.
    Sub LeaveWith(ByVal box As TextBox, ByVal text As String, ByVal other As Control)
        box.Focus()
        box.Text = text
        other.Focus()
    End Sub

    Function ShowOnForm(ByVal ParamArray controls() As Control) As Form
        UseUSCulture()
        Dim f As New Form
        f.Controls.AddRange(controls)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ' A DateTimeBox holds its inner box, the AM/PM label and the picker button, in that order.
    Function Inner(ByVal d As DateTimeBox) As TextBox
        Return CType(d.Controls(0), TextBox)
    End Function

    Function AmPm(ByVal d As DateTimeBox) As Label
        Return CType(d.Controls(1), Label)
    End Function

    Function PickerButton(ByVal d As DateTimeBox) As Object
        Return d.Controls(2)
    End Function

    ' The message the inner box shows in its tooltip.
    Function TipOf(ByVal d As DateTimeBox) As String
        Dim box As TextBox = Inner(d)
        Dim tip As ToolTip = CType(box.GetType().GetField("ToolTip1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box), ToolTip)
        Return tip.GetToolTip(box)
    End Function

End Module
