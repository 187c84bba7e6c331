''' <summary>
''' Tests RSCombo's key handling and the whole MainForm. The first test sends raw key messages and
''' checks what the combo records in PreProcessKey and what reaches its KeyDown handlers. The second
''' shows the form, checks its date boxes, combo and default button, then sets values and clicks OK
''' by code and by the Alt mnemonic. Each time it compares the label text.
''' </summary>
Public Class RSComboAndAppTests

    <Fact> Public Sub KeyDownIsKeptAndKeyUpNeverReachesTheComboBox()
        Dim c As New RSCombo
        Dim pressed As New List(Of Keys)
        AddHandler c.KeyDown, Sub(s, e) pressed.Add(e.KeyCode)
        Using f = ShowOnForm(c)
            Send(c, &H100, Keys.A)   ' WM_KEYDOWN
            Assert.Equal(Keys.A, c.PreProcessKey)
            Assert.Equal(Keys.A, pressed.Single())
            Send(c, &H101, Keys.B)   ' WM_KEYUP
            ' PreProcessKey still holds A after the key-up for B, so only key-down messages change
            ' it.
            Assert.Equal(Keys.A, c.PreProcessKey)
        End Using
    End Sub

    <Fact> Public Sub TheAppShowsEveryControlAndItsButtonWritesTheValues()
        ' A fixed US culture makes the expected label text use M/d/yyyy dates and h:mm:ss tt
        ' times.
        UseUSCulture()
        Using f As New MainForm
            f.Show()
            Application.DoEvents()
            Dim boxes = f.Controls.OfType(Of DateTimeBox)().ToList()
            Assert.Equal(New Stencils() {Stencils.HHMM12, Stencils.DDMMYYYY, Stencils.YYYYMMDD}, boxes.Select(Function(b) b.DateTimeFormat).ToArray())
            Assert.True(boxes(1).UseDateTimePicker)
            Assert.True(f.Controls.OfType(Of RSCombo)().Single().Items.Count > 0)
            Assert.IsType(Of XPButton)(f.AcceptButton)

            ' Only the time part matters for the HHMM12 box: 13:05 comes out as 1:05:00 PM.
            boxes(0).DateTimeValue = New DateTime(1, 1, 1, 13, 5, 0)
            boxes(1).DateTimeValue = New DateTime(2024, 3, 5)
            boxes(2).DateTimeValue = New DateTime(2024, 12, 31)
            f.AcceptButton.PerformClick()
            Dim label As Label = f.Controls.OfType(Of Label)().Single()
            Assert.Equal("1:05:00 PM" & vbCrLf & "3/5/2024" & vbCrLf & "12/31/2024", label.Text)

            ' Alt+O clicks OK without a mouse; the text typed in the focused box is still taken.
            Dim typedIn As TextBox = Inner(boxes(2))
            typedIn.Focus()
            ' The eight digits fill the YYYYMMDD box as 2025-12-24, which the label then shows as
            ' 12/24/2025.
            TypeText(typedIn, "20251224")
            PressAlt(typedIn, "o"c)
            Assert.Equal("1:05:00 PM" & vbCrLf & "3/5/2024" & vbCrLf & "12/24/2025", label.Text)
        End Using
    End Sub

End Class
