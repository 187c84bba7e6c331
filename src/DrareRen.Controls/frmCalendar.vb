''' <summary>
''' A drop-down date picker: at load it builds a 6-by-7 grid of day labels, fills the year and month
''' combo boxes, and redraws the grid whenever either combo changes. SelectedDate is both the input,
''' which picks the month shown and the highlighted day, and the result, set by a day click, Today
''' or Clear, each of which then closes the form. The month and year pass between methods as strings
''' in dtpMonth and dtpYear. generateMonth calls getFirstDay and getLastDay, which read those
''' strings, and then walks intDay forward from the first day's cell.
''' </summary>
<System.ComponentModel.ToolboxItem(False)> Public Class frmCalendar

    ''' <summary>
    ''' Set by the caller before showing the form; the default Date value means no date, and the
    ''' form then opens on today.
    ''' </summary>
    Public SelectedDate As Date
    Public MouseLeaveClose As Boolean = True
    ''' <summary>
    ''' Year as digits and month as an English month name, matching the combo items, so both can be
    ''' parsed with the invariant culture.
    ''' </summary>
    Dim dtpYear, dtpMonth As String
    ''' <summary>
    ''' intDay is the grid index of the next day to draw, and generateMonth changes it as it runs;
    ''' intLastDay is the month length, or 0 if dtpMonth is no month name.
    ''' </summary>
    Dim intDay, intLastDay As Integer
    Const WDAY_MIN As Integer = 1
    Const WDAY_JAN As Integer = 31
    Const WDAY_FEB As Integer = 28
    Const WDAY_MAR As Integer = 31
    Const WDAY_APR As Integer = 30
    Const WDAY_MAY As Integer = 31
    Const WDAY_JUN As Integer = 30
    Const WDAY_JUL As Integer = 31
    Const WDAY_AUG As Integer = 31
    Const WDAY_SEP As Integer = 30
    Const WDAY_OCT As Integer = 31
    Const WDAY_NOV As Integer = 30
    Const WDAY_DEC As Integer = 31

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)     'Messageを受け取る部分
        ' WM_MOUSELEAVE is handled here and is not passed to the base class. Moving onto a
        ' child control also makes the form get this message, so the bounds check below keeps
        ' the window open in that case. With MouseLeaveClose False it stays open.
        If m.Msg = &H2A3 Then   ' WM_MouseLEAVE
            Try
                ' Left and Top of this form are screen coordinates, the same space as
                ' Cursor.Position.
                Dim r As New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
                If MouseLeaveClose And Not r.Contains(Cursor.Position) Then Me.Close()
            Catch ex As Exception

            End Try
        Else
            MyBase.WndProc(m)   ' 親クラスへ処理を引き継ぐ
        End If
    End Sub

    Private WithEvents btn As System.Windows.Forms.Label
    'Set up day label buttons

    Private Sub frmCalendar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim count As Integer
            Dim row As Integer
            Dim col As Integer

            count = 0
            row = 0
            col = 0
            Do
                btn = New Label
                btn.FlatStyle = System.Windows.Forms.FlatStyle.Popup
                ' Cells are 20 pixels with a 2-pixel gap; rows start 22 pixels down, below the
                ' combos.
                btn.Location = New System.Drawing.Point(4 + (22 * col), 22 + (22 * row))
                btn.Name = "btn" & count
                btn.Size = New System.Drawing.Size(20, 20)
                btn.TabIndex = 0
                btn.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                btn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                btn.Text = ""
                AddHandler btn.Click, AddressOf lblBtn_Click
                Me.Controls.Add(btn)
                ' True only when count+1 is a multiple of 7: count 6 gives 7/7 = 1 and wraps to
                ' the next row, while count 7 gives about 1.14 against CInt 1 and moves one column
                ' right.
                If (count + 1) / 7 = CInt((count + 1) / 7) Then
                    col = 0
                    row = row + 1
                Else
                    col = col + 1
                End If
                count = count + 1
            Loop While count <= 41

            For i As Integer = 1900 To 2200
                Me.cboYear.Items.Add(CStr(i))
            Next
            Me.cboMonth.Items.Add("January")
            Me.cboMonth.Items.Add("February")
            Me.cboMonth.Items.Add("March")
            Me.cboMonth.Items.Add("April")
            Me.cboMonth.Items.Add("May")
            Me.cboMonth.Items.Add("June")
            Me.cboMonth.Items.Add("July")
            Me.cboMonth.Items.Add("August")
            Me.cboMonth.Items.Add("September")
            Me.cboMonth.Items.Add("October")
            Me.cboMonth.Items.Add("November")
            Me.cboMonth.Items.Add("December")

            ' In these patterns "mm" means minutes, so the default Date 0001-01-01 00:00 formats
            ' as 0001-00-01.
            If Format(Me.SelectedDate, "yyyy-mm-dd") = "0001-00-01" _
              Or Format(Me.SelectedDate, "yyyy/mm/dd") = "0001/00/01" Then
                Me.SelectedDate = Now()
            End If

            dtpYear = Year(Me.SelectedDate)
            dtpMonth = Me.cboMonth.Items(Month(Me.SelectedDate) - 1)

            ' Setting SelectedIndex raises the combo's change handler, which redraws; the year is
            ' set first and the month selection then redraws with both values in place.
            For i As Integer = 0 To Me.cboYear.Items.Count - 1
                If Me.cboYear.Items(i) = dtpYear Then
                    Me.cboYear.SelectedIndex = i
                End If
            Next

            For i As Integer = 0 To Me.cboMonth.Items.Count - 1
                ' dtpMonth is taken from the items, so the match holds in any culture.
                If Me.cboMonth.Items(i) = dtpMonth Then
                    Me.cboMonth.SelectedIndex = i
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lblBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Builds text such as "March 5 2024" from the English month item, the clicked label's
        ' number and the year item.
        Me.SelectedDate = Date.Parse(Me.cboMonth.SelectedItem + " " + sender.Text + " " + Me.cboYear.SelectedItem, Globalization.CultureInfo.InvariantCulture)
        Me.Close()
    End Sub

    Private Sub getFirstDay()
        intDay = 0

        ' Weekday with Sunday first gives 1 to 7, so the result is the column of day 1: if the 1st
        ' is a Wednesday, Weekday gives 4 and intDay is 3 (btn3).
        intDay = Weekday(Date.Parse(dtpMonth & " " & WDAY_MIN & ", " & dtpYear, Globalization.CultureInfo.InvariantCulture) _
                    , FirstDayOfWeek.Sunday) - 1
    End Sub

    Private Sub getLastDay()
        intLastDay = 0

        Select Case dtpMonth
            Case "January"
                intLastDay = WDAY_JAN

            Case "February"
                ' Gregorian rule: 2000 is divisible by 400 and gets 29 days; 1900 is divisible by
                ' 100 but not 400 and gets 28.
                If (CInt(dtpYear) Mod 400 = 0) Or _
                   (CInt(dtpYear) Mod 4 = 0 And Not (CInt(dtpYear) Mod 100 = 0)) Then
                    intLastDay = 29
                Else
                    intLastDay = WDAY_FEB
                End If

            Case "March"
                intLastDay = WDAY_MAR

            Case "April"
                intLastDay = WDAY_APR

            Case "May"
                intLastDay = WDAY_MAY

            Case "June"
                intLastDay = WDAY_JUN

            Case "July"
                intLastDay = WDAY_JUL

            Case "August"
                intLastDay = WDAY_AUG

            Case "September"
                intLastDay = WDAY_SEP

            Case "October"
                intLastDay = WDAY_OCT

            Case "November"
                intLastDay = WDAY_NOV

            Case "December"
                intLastDay = WDAY_DEC

        End Select
    End Sub

    Private Sub generateMonth()
        Try
            Dim i As Integer
            getFirstDay()
            getLastDay()
            'clear out the calendar entries before rendering
            For Each ctl As Control In Me.Controls
                ' The fourth character of the name is the first digit after "btn", as the "1" in
                ' "btn12", so only the grid labels are reset.
                If TypeOf ctl Is Label AndAlso _
                   IsNumeric(Mid(ctl.Name, 4, 1)) Then
                    ctl.Text = ""
                    ctl.ForeColor = System.Drawing.SystemColors.ControlText
                    ctl.BackColor = System.Drawing.SystemColors.ButtonHighlight
                End If
            Next

            ' The last index used is at most 6 + 31 - 1 = 36, inside the 42 labels.
            For i = 1 To intLastDay

                For Each ctl As Control In Me.Controls
                    If ctl.Name = "btn" & intDay Then
                        ctl.Text = i
                        ctl.Visible = True
                        ' Only the day of SelectedDate in the shown month and year is highlighted.
                        If (Me.SelectedDate.Day = i And _
                            Me.cboMonth.Items(Month(Me.SelectedDate) - 1) = Me.cboMonth.Text And _
                            CStr(Year(Me.SelectedDate)) = Me.cboYear.Text) Then
                            ctl.ForeColor = System.Drawing.Color.Brown
                            ctl.BackColor = System.Drawing.Color.Lavender
                        End If
                    End If
                Next

                ' intDay is used up here, so getFirstDay must run again before every redraw.
                intDay = intDay + 1
            Next
            For Each ctl As Control In Me.Controls
                ' Hides every Label with empty text, not only day cells, so cells before day 1 and
                ' after the last day disappear.
                If TypeOf ctl Is Label AndAlso ctl.Text = "" Then
                    ctl.Visible = False
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboMonth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMonth.SelectedIndexChanged, cboMonth.TextChanged
        ' TextChanged is handled too; typed text that is no month name makes the parse in
        ' getFirstDay throw, and the catch leaves the grid as it was.
        dtpMonth = cboMonth.Text
        generateMonth()
    End Sub

    Private Sub cboYear_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboYear.SelectedIndexChanged, cboYear.TextChanged
        dtpYear = cboYear.Text
        generateMonth()
    End Sub

    Private Sub btnToday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToday.Click
        ' Now carries the current time of day into SelectedDate.
        Me.SelectedDate = Now()
        Me.Close()
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Nothing gives the default Date, which the unset check in Load turns into today when the
        ' form is loaded again.
        Me.SelectedDate = Nothing
        Me.Close()
    End Sub
End Class
