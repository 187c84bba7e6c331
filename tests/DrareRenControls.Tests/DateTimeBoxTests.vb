''' <summary>
''' Exercises DateTimeBox through its inner text box, AM/PM label and picker button, which the
''' helpers reach by child index and by reflection. The tests type characters as window messages, or
''' move the focus away to run the leave check. They then read the text, the tooltip message, the
''' back colour and DateTimeValue. Checks that depend on load come after ShowOnForm, because some
''' properties reach the inner controls only at that point.
''' </summary>
Public Class DateTimeBoxTests

    <Fact> Public Sub DateTimeValueShowsInTheStencil()
        UseUSCulture()
        Dim d As New DateTimeBox
        ' The stencil is set before the value, so the text is written in the new stencil. The
        ' separator stays "/" until DelimiterChar becomes ":" for the times.
        Dim shown = Function(format As Stencils, value As DateTime) As String
                        d.DateTimeFormat = format
                        d.DateTimeValue = value
                        Return Inner(d).Text
                    End Function
        Dim moment As New DateTime(2024, 3, 5, 13, 5, 9)
        Assert.Equal("05/03/2024", shown(Stencils.DDMMYYYY, moment))
        Assert.Equal("05/03/24", shown(Stencils.DDMMYY, moment))
        Assert.Equal("03/05/2024", shown(Stencils.MMDDYYYY, moment))
        Assert.Equal("2024/03/05", shown(Stencils.YYYYMMDD, moment))
        Assert.Equal("", shown(Stencils.DDMMYYYY, Nothing))
        d.DelimiterChar = ":"
        Assert.Equal("13:05", shown(Stencils.HHMM24, moment))
        ' 13:05:09 on a 12-hour stencil shows as 01:05:09, and the afternoon moves to the PM
        ' label, which becomes visible.
        Assert.Equal("01:05:09", shown(Stencils.HHMMSS12, moment))
        Assert.Equal("PM", AmPm(d).Text)
        Assert.True(AmPm(d).Visible)
        ' The 12-hour stencils find PM under a 24-hour culture too.
        UseGermanCulture()
        Assert.Equal("01:05", shown(Stencils.HHMM12, moment))
        UseUSCulture()
    End Sub

    <Fact> Public Sub AppearanceReachesTheInnerBoxAndLabelOnLoad()
        Dim d As New DateTimeBox With {.DateTimeFormat = Stencils.HHMM12, .Read_only = True, .AccessibleDescription = "start time",
                                       .AMPM_BackColor = Color.Navy, .AMPM_Enabled = True}
        ' Read_only is held until the control sits on a shown form.
        Assert.False(Inner(d).ReadOnly)
        Using f = ShowOnForm(d)
            Assert.True(Inner(d).ReadOnly)
            Assert.Equal("start time", Inner(d).AccessibleDescription)
            Assert.Equal(Color.Navy, AmPm(d).BackColor)
            Assert.True(AmPm(d).Enabled)
            Assert.True(AmPm(d).Visible)
        End Using
    End Sub

    <Fact> Public Sub TypingATimeFollowsItsRules()
        Dim d As New DateTimeBox With {.DateTimeFormat = Stencils.HHMM24, .DelimiterChar = ":"}
        Using f = ShowOnForm(d)
            Dim box As TextBox = Inner(d)
            ' A separator follows two hour digits. A first digit of 7 cannot begin a valid hour,
            ' so it becomes 07:. With 25, the 2 becomes 02 because 25 is over 23, and the 5 starts
            ' the minutes.
            Assert.Equal("12:34", TypedInto(box, "1234"))
            Assert.Equal("07:", TypedInto(box, "7"))
            Assert.Equal("02:5", TypedInto(box, "25"))
            Assert.Equal("12:", TypedInto(box, "12x"))
            Assert.Equal("Only digits and : are allowed in a time", TipOf(d))
            d.DateTimeFormat = Stencils.HHMM12
            ' On the 12-hour clock 13 is over 12, so the same rule gives 01:3. Typing p sets the
            ' label to PM and leaves the text alone.
            Assert.Equal("01:3", TypedInto(box, "13"))
            Assert.Equal("AM", AmPm(d).Text)
            TypeText(box, "p")
            Assert.Equal("PM", AmPm(d).Text)
            Assert.Equal("01:3", box.Text)
        End Using
    End Sub

    <Fact> Public Sub TypingADateFollowsItsStencil()
        Dim d As New DateTimeBox With {.DateTimeFormat = Stencils.YYYYMMDD, .ErrMessageRightDay = "no such day"}
        Using f = ShowOnForm(d)
            Dim box As TextBox = Inner(d)
            ' Separators follow the year and the month. A month digit above 1, such as 7, is
            ' padded to 07.
            Assert.Equal("2024/03/05", TypedInto(box, "20240305"))
            Assert.Equal("2024/07/", TypedInto(box, "20247"))
            ' A separator typed after one month digit closes the month, and a lone day digit is
            ' padded. A lone year digit followed by the separator takes the prefix 200, giving
            ' 2005.
            Assert.Equal("2024/1/05", TypedInto(box, "20241/5"))
            Assert.Equal("2005/", TypedInto(box, "5/"))
            Assert.Equal("", TipOf(d))
            ' February 2024 has 29 days, so 31 fails, and the box's own ErrMessageRightDay
            ' replaces the default text.
            TypedInto(box, "20240231")
            Assert.Equal("no such day", TipOf(d))
            ' Day-first dates have no typing rules: digits and the separator go in as typed, up to the stencil's length.
            d.DateTimeFormat = Stencils.DDMMYYYY
            Assert.Equal("5/3/2024", TypedInto(box, "5/3/2024"))
            ' The stencil is 10 characters long, so the eleventh key is dropped.
            Assert.Equal("1/1/2024/5", TypedInto(box, "1/1/2024/55"))
            Assert.Equal("05", TypedInto(box, "0x5"))
            Assert.Equal("Only digits and / are allowed in a date", TipOf(d))
        End Using
    End Sub

    <Fact> Public Sub LeavingTheBoxChecksTheTextAndSetsTheValue()
        Dim d As New DateTimeBox With {.ErrMessageMaxMonths = "which month?", .ErrMessageMaxMinutes = "which minute?", .ProblemColor = Color.Pink}
        Dim other As New TextBox
        Using f = ShowOnForm(d, other)
            Dim box As TextBox = Inner(d)
            ' The default day-first stencil checks month 13 before day 31, so the custom month
            ' message shows and the box turns ProblemColor.
            LeaveWith(box, "31/13/2024", other)
            Assert.Equal("which month?", TipOf(d))
            Assert.Equal(Color.Pink, box.BackColor)
            LeaveWith(box, "05/03/2024", other)
            Assert.Equal(New DateTime(2024, 3, 5), d.DateTimeValue)
            Assert.Equal("05/03/2024", box.Text)
            Assert.Equal("", TipOf(d))
            Assert.NotEqual(Color.Pink, box.BackColor)
            ' A blank box with notEmptyOnly set and no DefaultValue is a fault. DateTimeValue
            ' keeps the last good value, since only a passing text is stored.
            d.notEmptyOnly = True
            LeaveWith(box, "", other)
            Assert.Equal(Color.Pink, box.BackColor)
            Assert.Equal(New DateTime(2024, 3, 5), d.DateTimeValue)
            ' A blank box is filled with DefaultValue before the check, so the value becomes 1
            ' January 2020.
            d.DefaultValue = "01/01/2020"
            LeaveWith(box, "", other)
            Assert.Equal(New DateTime(2020, 1, 1), d.DateTimeValue)
            Assert.Equal("01/01/2020", box.Text)

            d.DelimiterChar = ":"
            d.DateTimeFormat = Stencils.HHMM24
            LeaveWith(box, "12:75", other)
            Assert.Equal("which minute?", TipOf(d))
            d.DateTimeFormat = Stencils.HHMM12
            AmPm(d).Text = "PM"
            ' With PM on the label, hour 1 becomes 1 Mod 12 + 12 = 13, while the text stays as
            ' typed.
            LeaveWith(box, "01:05", other)
            Assert.Equal(New TimeSpan(13, 5, 0), d.DateTimeValue.TimeOfDay)
            Assert.Equal("01:05", box.Text)
        End Using
    End Sub

    <Fact> Public Sub LeavingTheBoxFindsTheFirstFaultOfEachPart()
        Dim d As New DateTimeBox
        Dim other As New TextBox
        Using f = ShowOnForm(d, other)
            Dim box As TextBox = Inner(d)
            Dim fault = Function(format As Stencils, text As String) As String
                            d.DateTimeFormat = format
                            LeaveWith(box, text, other)
                            Return TipOf(d)
                        End Function
            Dim invalidDay As String = "This day does not exist in that month"
            Dim yearFault As String = "The year is missing or does not start with 1 or 2"
            ' The text is split only at the separator, so the dash stays inside a part and fails
            ' the digits-only check.
            Assert.Equal("Only digits and / are allowed in a date", fault(Stencils.DDMMYYYY, "05-03/2024"))
            ' 1900 is a multiple of 100 but not of 400, so it has no 29 February; 2000 does.
            Assert.Equal(invalidDay, fault(Stencils.DDMMYYYY, "29/02/1900"))
            Assert.Equal(invalidDay, fault(Stencils.DDMMYYYY, "31/04/2024"))
            Assert.Equal("", fault(Stencils.DDMMYYYY, "29/02/2000"))
            Assert.Equal(New DateTime(2000, 2, 29), d.DateTimeValue)
            Assert.Equal(yearFault, fault(Stencils.DDMMYYYY, "05/03/3024"))
            ' A missing year reads as -1, which lets the day pass as if in a leap year and then
            ' fails the year check.
            Assert.Equal(yearFault, fault(Stencils.DDMMYYYY, "05/03"))
            ' An empty first part reads as -1, which is outside the month range.
            Assert.Equal("Months run from 1 to 12", fault(Stencils.MMDDYYYY, "/05/2024"))
            Assert.Equal("", fault(Stencils.MMDDYYYY, "03/05/2024"))
            Assert.Equal(New DateTime(2024, 3, 5), d.DateTimeValue)
            ' DateSerial supplies the century of a two-digit year, so 99 gives 1999. 23 is not a
            ' multiple of 4, so 29 February fails.
            Assert.Equal("", fault(Stencils.DDMMYY, "05/03/99"))
            Assert.Equal(New DateTime(1999, 3, 5), d.DateTimeValue)
            Assert.Equal(invalidDay, fault(Stencils.DDMMYY, "29/02/23"))
            ' A blank text passes while notEmptyOnly is off and gives the default DateTime.
            Assert.Equal("", fault(Stencils.DDMMYY, ""))
            Assert.Equal(New DateTime(), d.DateTimeValue)

            d.DelimiterChar = ":"
            Assert.Equal("The hours are out of range", fault(Stencils.HHMM12, "13:00"))
            Assert.Equal("The hours are out of range", fault(Stencils.HHMM24, "24:00"))
            Assert.Equal("", fault(Stencils.HHMM24, "23:59"))
            Assert.Equal("Minutes and seconds run from 00 to 59", fault(Stencils.HHMMSS24, "12:30:60"))
            ' Without a third part the seconds read as -1, which fails the range that minutes and
            ' seconds share.
            Assert.Equal("Minutes and seconds run from 00 to 59", fault(Stencils.HHMMSS24, "12:30"))
            Assert.Equal("", fault(Stencils.HHMMSS24, "12:30:45"))
            Assert.Equal(New TimeSpan(12, 30, 45), d.DateTimeValue.TimeOfDay)
        End Using
    End Sub

    <Fact> Public Sub EventsReachSubscribersWithTheDateTimeBoxAsSender()
        Dim d As New DateTimeBox With {.DateTimeFormat = Stencils.HHMM12, .AMPM_Enabled = True}
        Dim heard As New List(Of String)
        ' Each handler counts an event only when the sender is the DateTimeBox itself.
        AddHandler d.Click, Sub(s, e) If s Is d Then heard.Add("Click")
        AddHandler d.KeyPress, Sub(s, e) If s Is d Then heard.Add("KeyPress " & e.KeyChar)
        AddHandler d.ValueChanged, Sub(s, e) If s Is d Then heard.Add("ValueChanged")
        AddHandler d.AMPMClick, Sub(s, e) If s Is d Then heard.Add("AMPMClick")
        Using f = ShowOnForm(d)
            CallProtected(Inner(d), "OnClick", EventArgs.Empty)
            TypeText(Inner(d), "1")
            CallProtected(AmPm(d), "OnClick", EventArgs.Empty)
        End Using
        ' Typing 1 raises KeyPress and then ValueChanged, between the inner box's click and the
        ' label's click.
        Assert.Equal({"Click", "KeyPress 1", "ValueChanged", "AMPMClick"}, heard)
    End Sub

    <Fact> Public Sub ThePickerOpensOnTheValueAndWritesTheChosenDay()
        Dim d As New DateTimeBox With {.UseDateTimePicker = True}
        Dim time As New DateTimeBox With {.DateTimeFormat = Stencils.HHMM24, .UseDateTimePicker = True}
        Dim shortYear As New DateTimeBox With {.DateTimeFormat = Stencils.DDMMYY, .UseDateTimePicker = True}
        ' The picker button shows only once the box is on a form, and here it stays hidden for the
        ' time and two-digit-year stencils.
        Assert.False(PickerButton(d).Visible)
        Using f = ShowOnForm(d, time, shortYear)
            Assert.True(PickerButton(d).Visible)
            Assert.False(PickerButton(time).Visible)
            Assert.False(PickerButton(shortYear).Visible)

            d.DateTimeValue = New DateTime(2024, 3, 5)
            Dim openedOn As DateTime, pressed As Boolean, top As Integer
            ' The open calendar is handled from a timer tick while the button's click is running.
            ' The tick waits for a visible calendar, records its date, the button's Clicked state
            ' and its top, then clicks btn24, which is 20 March.
            Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim cal As frmCalendar = Application.OpenForms.OfType(Of frmCalendar)().FirstOrDefault()
                                       If cal Is Nothing OrElse Not cal.Visible Then Return
                                       timer.Stop()
                                       openedOn = cal.SelectedDate
                                       pressed = PickerButton(d).Clicked
                                       top = cal.Top
                                       CallProtected(cal.Controls("btn24"), "OnClick", EventArgs.Empty)
                                   End Sub
            timer.Start()
            PickerButton(d).PerformClick()
            timer.Dispose()
            Assert.Equal(New DateTime(2024, 3, 5), openedOn)
            Assert.True(pressed)
            ' The calendar opens with its top at the inner box's bottom edge on screen.
            Assert.Equal(Inner(d).PointToScreen(Point.Empty).Y + Inner(d).Height, top)
            Assert.Equal(New DateTime(2024, 3, 20), d.DateTimeValue)
            Assert.Equal("20/03/2024", Inner(d).Text)
            Assert.False(PickerButton(d).Clicked)
        End Using
    End Sub

End Class
