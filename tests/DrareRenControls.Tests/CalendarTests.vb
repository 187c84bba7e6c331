''' <summary>
''' Drives frmCalendar directly: each test sets SelectedDate, shows the form, then reads day labels
''' by name, picks months and years through the combo boxes, clicks buttons or sends a window
''' message. The checks cover the grid layout, leap years, the chosen date and when the form hides.
''' The culture is set before building any calendar whose text is checked, and US culture is
''' restored at the end.
''' </summary>
Public Class CalendarTests

    Private Const WM_MOUSELEAVE As Integer = &H2A3

    ''' <summary>
    ''' Takes the largest number among the labels that show text, which is the month's last day in
    ''' the grid.
    ''' </summary>
    Private Function LastDay(ByVal cal As frmCalendar) As Integer
        Return cal.Controls.OfType(Of Label)().Where(Function(c) c.Text <> "").Max(Function(c) CInt(c.Text))
    End Function

    <Fact> Public Sub TheGridFollowsTheMonthAndYear()
        UseUSCulture()
        Using cal As New frmCalendar With {.SelectedDate = New DateTime(2024, 3, 5)}
            cal.Show()
            ' 1 March 2024 sits in btn5, so day d is in btn(d + 4). Day 5, the selected date, is
            ' btn9 and is brown; day 31 is btn35, and btn36 is hidden.
            Assert.Equal("", cal.Controls("btn4").Text)
            Assert.Equal("1", cal.Controls("btn5").Text)
            Assert.Equal("31", cal.Controls("btn35").Text)
            Assert.False(cal.Controls("btn36").Visible)
            Assert.Equal(Color.Brown, cal.Controls("btn9").ForeColor)
            Assert.NotEqual(Color.Brown, cal.Controls("btn10").ForeColor)

            Dim month As ComboBox = CType(cal.Controls("cboMonth"), ComboBox)
            Dim year As ComboBox = CType(cal.Controls("cboYear"), ComboBox)
            month.SelectedItem = "February"
            year.SelectedItem = "2000"
            Assert.Equal(29, LastDay(cal))
            ' February 2000 begins in btn2. 2000 is a leap year as a multiple of 400, while 1900
            ' and 2100 are multiples of 100 only, so they stop at 28.
            Assert.Equal("1", cal.Controls("btn2").Text)
            year.SelectedItem = "1900"
            Assert.Equal(28, LastDay(cal))
            year.SelectedItem = "2100"
            Assert.Equal(28, LastDay(cal))
        End Using

        ' The calendar's month names are its own, whatever the culture.
        UseGermanCulture()
        Using cal As New frmCalendar With {.SelectedDate = New DateTime(2024, 3, 5)}
            cal.Show()
            Assert.Equal("1", cal.Controls("btn5").Text)
            Assert.Equal(Color.Brown, cal.Controls("btn9").ForeColor)
            ' With the same layout, btn24 holds day 20, so clicking it selects 20 March under the
            ' German culture too.
            CallProtected(cal.Controls("btn24"), "OnClick", EventArgs.Empty)
            Assert.Equal(New DateTime(2024, 3, 20), cal.SelectedDate)
        End Using
        UseUSCulture()
    End Sub

    <Fact> Public Sub TodayAndClearSetTheDateAndClose()
        UseUSCulture()
        Dim cal As New frmCalendar With {.SelectedDate = New DateTime(2024, 3, 5)}
        cal.Show()
        CType(cal.Controls("btnToday"), Button).PerformClick()
        Assert.Equal(DateTime.Today, cal.SelectedDate.Date)
        Assert.False(cal.Visible)

        cal = New frmCalendar With {.SelectedDate = New DateTime(2024, 3, 5)}
        cal.Show()
        CType(cal.Controls("btnClear"), Button).PerformClick()
        Assert.Equal(New DateTime(), cal.SelectedDate)
        Assert.False(cal.Visible)
    End Sub

    <Fact> Public Sub MouseLeaveClosesOnlyWhileMouseLeaveCloseIsSet()
        ' The cursor is parked at the screen corner, away from the form at 400,400, so the leave
        ' message matches where the mouse really is.
        Cursor.Position = New Point(0, 0)
        Dim cal As New frmCalendar With {.MouseLeaveClose = False, .Location = New Point(400, 400)}
        cal.Show()
        Send(cal, WM_MOUSELEAVE, 0)
        Assert.True(cal.Visible)
        cal.MouseLeaveClose = True
        Send(cal, WM_MOUSELEAVE, 0)
        Assert.False(cal.Visible)
    End Sub

End Class
