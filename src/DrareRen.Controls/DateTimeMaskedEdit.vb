Partial Public Class DateTimeBox

    Partial Private Class DateTimeMaskedEdit

        Public notEmptyOnly As Boolean
        Public ProblemColor As Color
        Public DefaultValue As String
        Public ErrMessageVisible As Boolean
        Public ErrMessageMaxMonths As String
        Public ErrMessageMaxMinutes As String
        Public ErrMessageMaxHours As String
        Public ErrMessageYearsStart As String

        Public Sub New()
            ToolTip1 = New ToolTip
        End Sub

        ''' <summary>
        ''' FullLength and MaxLength take the length of a full text of the stencil.
        ''' </summary>
        Public WriteOnly Property DateTimeFormat() As Stencils
            Set(ByVal value As Stencils)
                stencil = value
                Select Case stencil
                    Case Stencils.DDMMYYYY, Stencils.MMDDYYYY, Stencils.YYYYMMDD
                        FullLength = 10
                    Case Stencils.HHMM12, Stencils.HHMM24
                        FullLength = 5
                    Case Else
                        FullLength = 8
                End Select
                MaxLength = FullLength
            End Set
        End Property

        Public WriteOnly Property DelimiterChar() As String
            Set(ByVal value As String)
                strSeparatorCharacter = value
            End Set
        End Property

        ''' <summary>
        ''' Marks the box in ProblemColor and, when messages are visible, puts the message in its
        ''' tooltip.
        ''' </summary>
        Private Sub ShowError(ByVal message As String)
            If ErrMessageVisible Then
                ToolTip1.SetToolTip(Me, message)
            End If
            BackColor = ProblemColor
        End Sub

        ''' <summary>
        ''' Whether the day exists in the month of that year. A year of -1 is not known yet and
        ''' counts as a leap year, so 29 February passes.
        ''' </summary>
        Private Function IsValidDay(ByVal month As Integer, ByVal day As Integer, ByVal year As Integer) As Boolean
            If month < 1 Or month > 12 Or day < 1 Then
                Return False
            End If
            Dim leap As Boolean = year = -1 Or year Mod 4 = 0 And year Mod 100 <> 0 Or year Mod 400 = 0
            Return day <= Date.DaysInMonth(IIf(leap, 2000, 2001), month)
        End Function

        Private Structure EditState
            Public Position As Integer
            Public BackColor As Color
            Public ForeColor As Color
            Public IsActive As Boolean
            Public TextLength As Integer
            Public SeparatorIndex As Integer
            Public IsEditing As Boolean
        End Structure

        ''' <summary>
        ''' The time stencils and the year-first date have typing rules. The other dates take
        ''' digits, the separator and backspace as typed.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            Select Case stencil
                Case Stencils.HHMM12, Stencils.HHMM24, Stencils.HHMMSS12, Stencils.HHMMSS24
                    VerifyFromTime(e)
                Case Stencils.YYYYMMDD
                    VerifyFromDate(e)
                Case Else
                    If Not (Char.IsDigit(e.KeyChar) Or CStr(e.KeyChar) = strSeparatorCharacter Or e.KeyChar = ControlChars.Back) Then
                        e.Handled = True
                        ShowError(MessageOrDefault(ErrMessageNumericOnly, DefaultMessages.DateFormatFirst & strSeparatorCharacter & DefaultMessages.DateFormatLast))
                    End If
            End Select
            MyBase.OnKeyPress(e)
        End Sub

        ''' <summary>
        ''' A box left blank takes DefaultValue. A text that passes the check becomes the
        ''' DateTimeBox's value as it is typed and clears the mark; a fault is shown instead.
        ''' </summary>
        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            Dim owner As DateTimeBox = CType(Me.Parent, DateTimeBox)
            Dim value As DateTime
            If Text = "" Then
                Text = DefaultValue
            End If
            Dim fault As String = ReadText(value)
            If fault = "" Then
                ToolTip1.SetToolTip(Me, "")
                BackColor = owner.box_BackColor
                owner.m_DateTimeValue = value
            Else
                ShowError(fault)
            End If
            MyBase.OnLeave(e)
        End Sub

        Private Function MessageOrDefault(ByVal message As String, ByVal defaultMessage As String) As String
            Return IIf(message = "", defaultMessage, message)
        End Function

        ''' <summary>
        ''' The number in part index of the text, or -1 where that part is missing.
        ''' </summary>
        Private Function PartValue(ByVal parts() As String, ByVal index As Integer) As Long
            If index < parts.Length AndAlso parts(index) <> "" Then
                Return CLng(parts(index))
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Checks the text against the stencil and returns the message of the first fault, or ""
        ''' when it passes. Value is then the date, or the time, that the text makes; a blank text
        ''' makes the default DateTime.
        ''' </summary>
        Private Function ReadText(ByRef value As DateTime) As String
            If Text = "" Then
                value = Nothing
                Return IIf(notEmptyOnly, DefaultMessages.NotEmpty, "")
            End If
            Dim parts() As String = Split(Text, strSeparatorCharacter)
            Dim isTime As Boolean = stencil >= Stencils.HHMM12
            For Each part As String In parts
                For Each c As Char In part
                    If Not Char.IsDigit(c) Then
                        Return MessageOrDefault(ErrMessageNumericOnly, IIf(isTime, DefaultMessages.TimeFormatFirst & strSeparatorCharacter & DefaultMessages.TimeFormatLast, _
                                                                             DefaultMessages.DateFormatFirst & strSeparatorCharacter & DefaultMessages.DateFormatLast))
                    End If
                Next
            Next
            If isTime Then
                Dim twelve As Boolean = stencil = Stencils.HHMM12 Or stencil = Stencils.HHMMSS12
                Dim hour As Long = PartValue(parts, 0)
                Dim minute As Long = PartValue(parts, 1)
                Dim second As Long = IIf(stencil = Stencils.HHMMSS12 Or stencil = Stencils.HHMMSS24, PartValue(parts, 2), 0)
                If hour < 0 Or hour > IIf(twelve, 12, 23) Then
                    Return MessageOrDefault(ErrMessageMaxHours, DefaultMessages.MaxHours)
                End If
                If minute < 0 Or minute > 59 Or second < 0 Or second > 59 Then
                    Return MessageOrDefault(ErrMessageMaxMinutes, DefaultMessages.MaxMinutes)
                End If
                If twelve Then
                    hour = hour Mod 12 + IIf(CType(Me.Parent, DateTimeBox).AMPM.Text = "PM", 12, 0)
                End If
                value = TimeSerial(hour, minute, second)
            Else
                Dim dayIndex, monthIndex, yearIndex As Integer
                Select Case stencil
                    Case Stencils.DDMMYYYY, Stencils.DDMMYY
                        dayIndex = 0 : monthIndex = 1 : yearIndex = 2
                    Case Stencils.MMDDYYYY, Stencils.MMDDYY
                        monthIndex = 0 : dayIndex = 1 : yearIndex = 2
                    Case Stencils.YYYYMMDD
                        yearIndex = 0 : monthIndex = 1 : dayIndex = 2
                End Select
                Dim month As Long = PartValue(parts, monthIndex)
                Dim day As Long = PartValue(parts, dayIndex)
                Dim yearText As String = If(yearIndex < parts.Length, parts(yearIndex), "")
                Dim yearLength As Integer = IIf(stencil = Stencils.DDMMYY Or stencil = Stencils.MMDDYY, 2, 4)
                Dim year As Integer = IIf(yearText.Length = yearLength, Val(yearText), -1)
                If month < 1 Or month > 12 Then
                    Return MessageOrDefault(ErrMessageMaxMonths, DefaultMessages.MaxMonths)
                End If
                If Not IsValidDay(month, day, year) Then
                    Return MessageOrDefault(ErrMessageRightDay, DefaultMessages.InvalidDate)
                End If
                If year = -1 Or yearLength = 4 And Not yearText Like "[12]*" Then
                    Return MessageOrDefault(ErrMessageYearsStart, DefaultMessages.YearsStart)
                End If
                ' A two-digit year takes its century from the calendar, as DateSerial does.
                value = DateSerial(year, month, day)
            End If
            Return ""
        End Function

    End Class

    ''' <summary>
    ''' The messages shown where no text of its own is set on the DateTimeBox.
    ''' </summary>
    Private NotInheritable Class DefaultMessages
        Public Const TimeFormatFirst As String = "Only digits and "
        Public Const TimeFormatLast As String = " are allowed in a time"
        Public Const DateFormatFirst As String = "Only digits and "
        Public Const DateFormatLast As String = " are allowed in a date"
        Public Const InvalidDate As String = "This day does not exist in that month"
        Public Const MaxHours As String = "The hours are out of range"
        Public Const MaxMinutes As String = "Minutes and seconds run from 00 to 59"
        Public Const MaxMonths As String = "Months run from 1 to 12"
        Public Const YearsStart As String = "The year is missing or does not start with 1 or 2"
        Public Const NotEmpty As String = "A value is required"
        ' A lone year digit followed by the separator is completed with this, so 5 gives 2005.
        Public Const CenturyPrefix As String = "200"
    End Class

End Class
