' Validates key presses for a text box nested in DateTimeBox that types times and dates one
' segment at a time. Each method first works out the caret's one-based place in its segment and
' the segment's index, then does one of two things. It can write the text itself (padding zeros,
' inserting separators, expanding short years) and set Handled, or it can leave Handled false so
' the TextBox inserts the key. Both depend on stencil, strSeparatorCharacter and FullLength being
' set beforehand. The time path also toggles AMPM on the parent, so the box must sit inside a
' DateTimeBox.
#Region "Imports"

Imports System
Imports System.Drawing.ToolboxBitmapAttribute
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Windows.Forms

#End Region

#Region "DrareRen controls"

#Region "Class DateTimeBox"

Partial Public Class DateTimeBox
    Inherits System.Windows.Forms.UserControl

#Region "Class DateTimeMaskedEdit"

    Partial Private Class DateTimeMaskedEdit
        Inherits TextBox

        ''' <summary>
        ''' Selects 12- or 24-hour and with or without seconds in the time path; that choice decides
        ''' hour limits, whether AM/PM toggles and how many segments exist.
        ''' </summary>
        Private stencil As Stencils
        ''' <summary>
        ''' Compared against CStr(e.KeyChar), so only a one-character separator can ever match a
        ''' typed key.
        ''' </summary>
        Private strSeparatorCharacter As String
        ''' <summary>
        ''' When left empty, a message built from DefaultMessages and the separator is shown
        ''' instead; ErrMessageRightDay falls back the same way.
        ''' </summary>
        Public ErrMessageNumericOnly As String
        Public ErrMessageRightDay As String
        ''' <summary>
        ''' Place.Position holds the one-based place in the current segment and
        ''' CurrentSegment.Position the segment index. Both are recomputed at the start of each key.
        ''' </summary>
        Private Place As EditState
        Private CurrentSegment As EditState
        ''' <summary>
        ''' Upper bound on text length. Digits are dropped once Text reaches it, and any key with
        ''' the caret at or past it is swallowed.
        ''' </summary>
        Private FullLength As Integer
        Private ToolTip1 As ToolTip

        ''' <summary>
        ''' Handles one key press for time stencils (hours, minutes and optionally seconds), padding
        ''' single digits and inserting separators so the text stays in two-digit segments.
        ''' </summary>
        Private Sub VerifyFromTime(ByVal e As KeyPressEventArgs)
            Dim startPos, found As Integer
            Dim textLength As Integer = Text.Length
            ' Only separators before the caret count, so sepIndex is the start of the segment
            ' being typed into, or -1 in the first segment.
            Dim sepIndex As Integer = Text.Substring(0, Me.SelectionStart).LastIndexOf(strSeparatorCharacter)
            ' Gives the place of the character about to be typed. "12:3" with the caret at 4 gives
            ' 4-2=2, and an empty text gives 0-(-1)=1.
            Place.Position = Me.SelectionStart - Text.Substring(0, Me.SelectionStart).LastIndexOf(strSeparatorCharacter)
            CurrentSegment.Position = 0
            CurrentSegment.BackColor = Me.BackColor
            CurrentSegment.ForeColor = Me.ForeColor
            CurrentSegment.IsActive = True
            CurrentSegment.TextLength = textLength
            CurrentSegment.SeparatorIndex = sepIndex
            CurrentSegment.IsEditing = True
            ' Counts the separators left of the caret one InStr hit at a time; that count is the
            ' segment index (0 hours, 1 minutes, 2 seconds).
            Dim beforeCaret As String = Mid(Text, 1, Me.SelectionStart)
            startPos = 1
            found = 0
            Do
                found = InStr(Mid(beforeCaret, startPos), strSeparatorCharacter)
                If found > 0 Then
                    CurrentSegment.Position += 1
                    startPos += found
                Else
                    Exit Do
                End If
            Loop
            ' A fully selected text is wiped before the key is applied, but letters skip this so
            ' they can toggle AM/PM without erasing the time.
            If Me.SelectedText = Text And Not Char.IsLetter(e.KeyChar) Then
                sepIndex = -1
                Place.Position = 0
                CurrentSegment.Position = 0
                Text = ""
                textLength = 0
            End If
            If Char.IsDigit(e.KeyChar) Or CStr(e.KeyChar) = strSeparatorCharacter Or e.KeyChar = ControlChars.Back Then
                If e.KeyChar <> ControlChars.Back Then
                    If CStr(e.KeyChar) <> strSeparatorCharacter Then
                        ' Once the text has FullLength characters the digit is dropped. In 12-hour
                        ' stencils, a second digit in a segment past the hours flips AM/PM
                        ' instead.
                        If textLength >= FullLength And Not (Me.SelectedText = Text) Then
                            ' sepIndex>1 means the caret is past the hours, so a second digit
                            ' there toggles AM/PM rather than being ignored.
                            If sepIndex > 1 And Place.Position = 2 And (stencil = Stencils.HHMM12 Or stencil = Stencils.HHMMSS12) Then
                                Dim parentBox As DateTimeBox = CType(Me.Parent, DateTimeBox)
                                parentBox.AMPM.Text = CStr(IIf(parentBox.AMPM.Text = "AM", "PM", "AM"))
                            End If
                            e.Handled = True
                            Exit Sub
                        End If
                        If Me.SelectionStart = textLength Then
                            ' Two digits already fill the hours or minutes, so a separator is
                            ' appended before the new digit is considered.
                            If Place.Position = 3 And CurrentSegment.Position < 2 AndAlso CStr(e.KeyChar) <> strSeparatorCharacter Then
                                CurrentSegment.Position += 1
                                Me.AppendText(strSeparatorCharacter)
                            End If
                            ToolTip1.SetToolTip(Me, "")
                            ' And binds tighter than Or here: the branch runs for the second digit
                            ' of any segment, or for a first hours digit above 2.
                            If Place.Position = 2 Or CInt(e.KeyChar.ToString()) > 2 And CurrentSegment.Position = 0 Then
                                ' The segment's digits after the separator plus the new key; in
                                ' the first segment it is just the key.
                                Dim segment As String = CStr(IIf(sepIndex = -1, e.KeyChar.ToString(), Text.Substring(sepIndex + 1) & e.KeyChar.ToString()))
                                If CurrentSegment.Position < 2 Then
                                    If Me.SelectionStart = textLength Then
                                        If Place.Position = 1 Then
                                            Me.AppendText("0")
                                        End If
                                        Me.AppendText(e.KeyChar.ToString())
                                    End If
                                    ' Still in the hours with at most two characters, so the hour
                                    ' value is checked against 24 or 12 and its first digit
                                    ' against 2 or 1.
                                    If sepIndex < 0 And Text.Length < 3 Then
                                        ' Example, 24-hour: "07" passes and becomes "07:", "19"
                                        ' becomes "19:", but "25" and "27" exceed 24 and are split
                                        ' below.
                                        If (CInt(Text) > IIf(stencil = Stencils.HHMMSS24 Or stencil = Stencils.HHMM24, 24, 12) Or CInt(Text.Substring(0, 1)) > IIf(stencil = Stencils.HHMMSS24 Or stencil = Stencils.HHMM24, 2, 1)) And (Text.Length < 3) Then
                                            Dim padded As String = Text.Insert(0, "0")
                                            Dim tooBig As Boolean
                                            ' A text too short for a second character counts as
                                            ' not too big.
                                            Try
                                                tooBig = CInt(Text.Substring(1, 1)) > 5
                                            Catch ex As Exception
                                                tooBig = False
                                            End Try
                                            ' "27" exceeds 25 and its 7 is above 5, so it becomes
                                            ' "02:07" (plus a separator with seconds). "25" has 5,
                                            ' so it becomes "02:5" and the minute is left open. In
                                            ' 12-hour the limit is 15, so "17" gives "01:07" and
                                            ' "13" gives "01:3".
                                            If CInt(Text) > IIf(stencil = Stencils.HHMMSS24 Or stencil = Stencils.HHMM24, 25, 15) And tooBig Then
                                                Text = padded.Insert(2, strSeparatorCharacter & "0")
                                                CurrentSegment.Position += 1
                                                If stencil = Stencils.HHMMSS24 Or stencil = Stencils.HHMMSS12 Then
                                                    Me.AppendText(strSeparatorCharacter)
                                                End If
                                            Else
                                                ' Pads the first hour digit and moves the second
                                                ' digit into the minutes, then puts the caret at the
                                                ' end so typing continues there.
                                                Text = padded.Insert(2, strSeparatorCharacter)
                                                Me.AppendText("")
                                                Me.SelectionStart = Text.Length
                                            End If
                                            CurrentSegment.Position += 1
                                        Else
                                            Me.AppendText(strSeparatorCharacter)
                                            CurrentSegment.Position += 1
                                        End If
                                        e.Handled = True
                                    ElseIf CurrentSegment.Position = 1 Then
                                        If CInt(segment) > 59 Then
                                            ' Assumes hours occupy indexes 0-1 with the separator
                                            ' at 2. For example, "02:65" becomes "02:065" and,
                                            ' with seconds, "02:06:5".
                                            Dim minutes As String = Text.Insert(3, "0")
                                            If stencil = Stencils.HHMMSS24 Or stencil = Stencils.HHMMSS12 Then
                                                Text = minutes.Insert(5, strSeparatorCharacter)
                                            ElseIf stencil = Stencils.HHMM24 Or stencil = Stencils.HHMM12 Then
                                                Text = minutes.Insert(5, "")
                                            End If
                                            Me.AppendText("")
                                            Me.SelectionStart = Text.Length
                                        ElseIf stencil = Stencils.HHMMSS24 Or stencil = Stencils.HHMMSS12 Then
                                            Me.AppendText(strSeparatorCharacter)
                                        End If
                                        CurrentSegment.Position += 1
                                        e.Handled = True
                                    End If
                                End If
                            ElseIf Place.Position = 1 And CInt(e.KeyChar.ToString()) > 5 And CurrentSegment.Position < 3 Then
                                If Place.Position = 1 Then
                                    Me.AppendText("0")
                                End If
                                Me.AppendText(e.KeyChar.ToString())
                                If CurrentSegment.Position < 2 And (stencil = Stencils.HHMMSS24 Or stencil = Stencils.HHMMSS12) Or CurrentSegment.Position < 1 And (stencil = Stencils.HHMM24 Or stencil = Stencils.HHMM12) Then
                                    Me.AppendText(strSeparatorCharacter)
                                End If
                                CurrentSegment.Position += 1
                                e.Handled = True
                            ElseIf CurrentSegment.Position = 2 And (stencil = Stencils.HHMM24 Or stencil = Stencils.HHMM12) Then
                                e.Handled = True
                            ElseIf Place.Position > 2 Then
                                e.Handled = True
                            End If
                        End If
                    Else
                        ' Both branches of IIf yield the whole text, since Substring(0) is the
                        ' full string.
                        Dim current As String = CStr(IIf(sepIndex = -1, Text.Substring(sepIndex + 1), Text))
                        If Place.Position = 1 Then
                            ' A separator typed into an empty segment first writes a "0", so "12:"
                            ' becomes "12:0:".
                            Text = current.Insert(sepIndex + 1, "0")
                            Me.AppendText(strSeparatorCharacter)
                            CurrentSegment.Position += 1
                            e.Handled = True
                        End If
                    End If
                    ' Nothing is typed with the caret at or beyond FullLength.
                    If Me.SelectionStart >= FullLength Then
                        e.Handled = True
                    End If
                Else
                    ' Backspace is left to the TextBox. The positions below are adjusted for the
                    ' character it removes, and this method does not read them again afterwards.
                    e.Handled = False
                    ' The last character is the separator itself, so deleting it steps back into
                    ' the previous segment.
                    If textLength - sepIndex = 1 Then
                        CurrentSegment.Position -= 1
                        If sepIndex > -1 Then
                            Place.Position = 2
                        Else
                            Place.Position -= 1
                        End If
                    ElseIf sepIndex > -1 Then
                        Place.Position = textLength - sepIndex - 1
                    Else
                        Place.Position = textLength - 1
                    End If
                End If
            ElseIf Not Char.IsDigit(e.KeyChar) And (stencil = Stencils.HHMM12 Or stencil = Stencils.HHMMSS12) Then
                Dim ownerBox As DateTimeBox = CType(Me.Parent, DateTimeBox)
                ownerBox.AMPM.Text = CStr(IIf(ownerBox.AMPM.Text = "AM", "PM", "AM"))
                e.Handled = True
            Else
                e.Handled = True
                ' Everything else is swallowed and reported, using the custom message when one is
                ' set.
                ShowError(CStr(IIf(ErrMessageNumericOnly = "", DefaultMessages.TimeFormatFirst & strSeparatorCharacter & DefaultMessages.TimeFormatLast, ErrMessageNumericOnly)))
            End If
        End Sub

        ''' <summary>
        ''' Handles one key press for a year, month and day date, with the year taking indexes 0-3,
        ''' month 5-6 and day 8-9. It pads single digits, validates month and day, and expands short
        ''' years when a separator is typed.
        ''' </summary>
        Private Sub VerifyFromDate(ByVal e As KeyPressEventArgs)
            Dim startPos, found As Integer
            Dim textLength As Integer = Text.Length
            ' Unlike the time path, this is the last separator in the whole text, not just before
            ' the caret.
            Dim sepIndex As Integer = Text.LastIndexOf(strSeparatorCharacter)
            Place.Position = Me.SelectionStart - Mid(Text, 1, Me.SelectionStart).LastIndexOf(strSeparatorCharacter)
            CurrentSegment.Position = 0
            CurrentSegment.BackColor = Me.BackColor
            CurrentSegment.ForeColor = Me.ForeColor
            CurrentSegment.IsActive = True
            CurrentSegment.TextLength = textLength
            CurrentSegment.SeparatorIndex = sepIndex
            CurrentSegment.IsEditing = True
            Dim beforeCaret As String = Mid(Text, 1, Me.SelectionStart)
            startPos = 1
            found = 0
            Do
                found = InStr(Mid(beforeCaret, startPos), strSeparatorCharacter)
                If found > 0 Then
                    CurrentSegment.Position += 1
                    startPos += found
                Else
                    Exit Do
                End If
            Loop
            ' Any key, letters included, wipes a fully selected text.
            If Me.SelectedText = Text Then
                sepIndex = -1
                Place.Position = 0
                CurrentSegment.Position = 0
                Text = ""
                textLength = 0
            End If
            If Char.IsDigit(e.KeyChar) Or CStr(e.KeyChar) = strSeparatorCharacter Or e.KeyChar = ControlChars.Back Then
                If e.KeyChar <> ControlChars.Back Then
                    If textLength >= FullLength And Not (Me.SelectedText = Text) Then
                        e.Handled = True
                    Else
                        If Me.SelectionStart = textLength Then
                            If CStr(e.KeyChar) <> strSeparatorCharacter Then
                                ' A fifth year digit or a third month digit first closes the
                                ' segment with a separator.
                                If (Place.Position = 5 And CurrentSegment.Position < 1 Or Place.Position = 3 And CurrentSegment.Position = 1) AndAlso CStr(e.KeyChar) <> strSeparatorCharacter Then
                                    CurrentSegment.Position += 1
                                    Me.AppendText(strSeparatorCharacter)
                                End If
                                ToolTip1.SetToolTip(Me, "")
                                ' And binds tighter than Or, so this covers a second month or day
                                ' digit, or a first one above 1.
                                If (Place.Position = 2 Or CInt(e.KeyChar.ToString()) > 1) And (CurrentSegment.Position = 1 Or CurrentSegment.Position = 2) Then
                                    Dim segment As String = CStr(IIf(sepIndex = -1, e.KeyChar.ToString(), Text.Substring(sepIndex + 1) & e.KeyChar.ToString()))
                                    ' Example: "2024-" plus "5" appends "05", and the branch below
                                    ' adds the separator, giving "2024-05-".
                                    If (Place.Position = 1 Or Place.Position = 5) And CurrentSegment.Position < 2 Then
                                        Me.AppendText("0")
                                        Me.AppendText(e.KeyChar.ToString())
                                    ElseIf Place.Position < 3 Then
                                        Me.AppendText(e.KeyChar.ToString())
                                    End If
                                    ' Still in the month, either as the first segment or with the
                                    ' year's separator at index 4.
                                    If sepIndex < 0 Or sepIndex = 4 Then
                                        ' A month above 12 is split. "2024-1" plus "3" gives
                                        ' "2024-013" and then "2024-01-3", while "2024-1" plus "5"
                                        ' gives "2024-01-05".
                                        If CInt(segment) > 12 Then
                                            Dim monthValue As String = Text.Insert(5, "0")
                                            ' A second digit above 3 cannot start a day, so it
                                            ' gets a leading zero in the day segment.
                                            If CInt(segment.Substring(1, 1)) > 3 Then
                                                Text = monthValue.Insert(7, strSeparatorCharacter & "0")
                                                CurrentSegment.Position += 1
                                                Me.AppendText("")
                                            Else
                                                Text = monthValue.Insert(7, strSeparatorCharacter)
                                                CurrentSegment.Position += 1
                                                Me.AppendText("")
                                            End If
                                            Me.SelectionStart = Text.Length
                                        Else
                                            Me.AppendText(strSeparatorCharacter)
                                            CurrentSegment.Position += 1
                                        End If
                                        e.Handled = True
                                    ElseIf CurrentSegment.Position = 2 Then
                                        ' A day starting with 4-9 is padded, so "2024-01-5"
                                        ' becomes "2024-01-05" and "2024-1-5" "2024-1-05".
                                        If CInt(Mid(segment, 1, 1)) > 3 Then
                                            Dim dayValue As String = Text.Insert(sepIndex + 1, "0")
                                            Text = dayValue.Insert(8, "")
                                            CurrentSegment.Position += 1
                                        End If
                                        ' The month is read from indexes 5-6 with any separator
                                        ' removed, which also handles a single-digit month. The
                                        ' digit stays in the text even when the error is shown.
                                        If Not IsValidDay(CInt(Replace(Text.Substring(5, 2), strSeparatorCharacter, "")), CInt(segment), -1) Then
                                            ShowError(CStr(IIf(ErrMessageRightDay = "", DefaultMessages.InvalidDate, ErrMessageRightDay)))
                                        ElseIf Place.Position = 2 Then
                                            CurrentSegment.Position += 1
                                        End If
                                        e.Handled = True
                                    Else
                                        Me.AppendText(strSeparatorCharacter)
                                        CurrentSegment.Position += 1
                                        e.Handled = True
                                    End If
                                ElseIf Place.Position = 1 And CInt(e.KeyChar.ToString()) > 1 And (CurrentSegment.Position = 1 Or CurrentSegment.Position = 2) Then
                                    If Place.Position = 1 Then
                                        Me.AppendText("0")
                                    End If
                                    Me.AppendText(e.KeyChar.ToString())
                                    If CurrentSegment.Position < 2 Then
                                        Me.AppendText(strSeparatorCharacter)
                                        CurrentSegment.Position += 1
                                    End If
                                    e.Handled = True
                                ElseIf Place.Position > 2 And CurrentSegment.Position = 3 Then
                                    e.Handled = True
                                ElseIf Place.Position = 1 And CurrentSegment.Position = 3 Then
                                    If CInt(e.KeyChar.ToString()) > 3 Then
                                        Me.AppendText("0")
                                        Me.AppendText(e.KeyChar.ToString())
                                        e.Handled = True
                                    End If
                                End If
                            ElseIf CurrentSegment.Position = 0 And Place.Position > 1 And Place.Position < 5 Then
                                Dim yearValue As String = CStr(IIf(sepIndex = -1, Text.Substring(sepIndex + 1), Text))
                                If Place.Position = 2 Then
                                    Text = yearValue.Insert(sepIndex + 1, DefaultMessages.CenturyPrefix)
                                ElseIf Place.Position = 3 Then
                                    ' Two digits pick a century: "85" becomes "1985" and "07"
                                    ' becomes "2007".
                                    Text = yearValue.Insert(sepIndex + 1, CStr(IIf(CInt(yearValue) > 29, "19", "20")))
                                ElseIf Place.Position = 4 Then
                                    ' Three digits get one leading digit: "987" becomes "1987" and
                                    ' "024" becomes "2024".
                                    Text = yearValue.Insert(sepIndex + 1, CStr(IIf(CInt(yearValue) > 300, "1", "2")))
                                End If
                                Me.AppendText(strSeparatorCharacter)
                                CurrentSegment.Position += 1
                                e.Handled = True
                            End If
                        End If
                        If Me.SelectionStart >= FullLength Then
                            e.Handled = True
                        End If
                    End If
                End If
            Else
                e.Handled = True
                ' The date path has no AM/PM, so every other non-digit key is swallowed and
                ' reported.
                ShowError(CStr(IIf(ErrMessageNumericOnly = "", DefaultMessages.DateFormatFirst & strSeparatorCharacter & DefaultMessages.DateFormatLast, ErrMessageNumericOnly)))
            End If
        End Sub

    End Class

#End Region

End Class

#End Region

#End Region
