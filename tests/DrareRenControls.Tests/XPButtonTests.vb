''' <summary>
''' Checks how XPButton paints and clicks on a shown form. Each visual state is checked by
''' repainting and then sampling one screen pixel on the left border, so the form must be visible
''' with its messages pumped before each read. Click counting runs through mouse messages,
''' PerformClick, the Alt mnemonic and Enter, first with the button enabled and then disabled.
''' </summary>
Public Class XPButtonTests

    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202
    Private Const WM_KEYDOWN As Integer = &H100

    ' Repaints the button on its form and reads the left edge strip off the screen.
    Private Function EdgeColor(ByVal b As XPButton) As Color
        ' Refresh paints at once and DoEvents clears pending messages, so the screen copy sees the
        ' new state and not the previous one.
        b.Refresh()
        Application.DoEvents()
        Dim picture As New Bitmap(1, 1)
        Using g As Graphics = Graphics.FromImage(picture)
            ' Two pixels in and halfway down lies on the left border, the strip whose colour is
            ' compared between states.
            g.CopyFromScreen(b.PointToScreen(New Point(2, b.Height \ 2)), Point.Empty, New Size(1, 1))
        End Using
        Return picture.GetPixel(0, 0)
    End Function

    <Fact> Public Sub EachStatePaintsItsOwnLook()
        Dim b As New XPButton With {.Text = "OK"}
        Using f = ShowOnForm(b)
            Assert.Equal(New Size(75, 23), b.Size)
            Dim normal As Color = EdgeColor(b)
            f.AcceptButton = b
            Dim defaultLook As Color = EdgeColor(b)
            CallProtected(b, "OnMouseEnter", EventArgs.Empty)
            Dim hover As Color = EdgeColor(b)
            ' The states pile up: the pressed sample is taken while the button is still default
            ' and hovered, and the disabled one on top of all that.
            CallProtected(b, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
            Dim pressed As Color = EdgeColor(b)
            b.Enabled = False
            Dim disabled As Color = EdgeColor(b)

            Assert.True(defaultLook.B > defaultLook.R, "default button edges are blue")
            Assert.True(hover.R > hover.B, "hover edges are orange")
            ' All five samples must differ, so no two states may share an edge colour.
            Assert.Equal(5, {normal, defaultLook, hover, pressed, disabled}.Distinct().Count())
        End Using
    End Sub

    <Fact> Public Sub ClickPerformClickAndMnemonicRaiseClickUnlessDisabled()
        Dim b As New XPButton With {.Text = "&OK"}
        Dim other As New TextBox
        Dim clicks As Integer
        AddHandler b.Click, Sub() clicks += 1
        Using f = ShowOnForm(other, b)
            ' The lParam &H50005 packs x=5 in the low word and y=5 in the high word, a point
            ' inside the button, so the following up message completes one click.
            Send(b, WM_LBUTTONDOWN, 1, &H50005)
            Send(b, WM_LBUTTONUP, 0, &H50005)
            Assert.Equal(1, clicks)
            b.PerformClick()
            Assert.Equal(2, clicks)
            other.Focus()
            PressAlt(other, "o"c)
            Assert.Equal(3, clicks)
            ' Enter raises KeyDown and draws the button pressed, which takes the focus, but does not click.
            Dim pressed As New List(Of Keys)
            AddHandler b.KeyDown, Sub(s, e) pressed.Add(e.KeyCode)
            Send(b, WM_KEYDOWN, Keys.Enter)
            Assert.Equal(Keys.Enter, pressed.Single())
            Assert.True(b.Focused)
            Assert.Equal(3, clicks)
            ' Once disabled, neither PerformClick nor the mnemonic may raise Click, so the count
            ' must stay at three.
            b.Enabled = False
            b.PerformClick()
            PressAlt(other, "o"c)
            Assert.Equal(3, clicks)
        End Using
    End Sub

End Class
