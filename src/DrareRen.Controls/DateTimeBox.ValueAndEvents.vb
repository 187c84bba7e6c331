Imports System.Drawing
Imports System.ComponentModel

Partial Public Class DateTimeBox
    Inherits UserControl

    'COMPONENT ITSELF

    <Browsable(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    Description("Define Value for DateTime box"), _
    Category("Values")> _
    Public Property DateTimeValue() As DateTime
        Get
            ' Only the setter below writes this field, so text typed into box is not read back
            ' here. The getter returns the last value assigned, including the one BTN_Click writes
            ' from the calendar.
            Return m_DateTimeValue
        End Get
        Set(ByVal Value As DateTime)
            ' The raw value is stored before any formatting, so a default DateTime that blanks the
            ' box is still what the getter returns.
            m_DateTimeValue = Value
            ' IsDate returns True for any Date argument, so the formatting below runs on every
            ' assignment.
            If IsDate(m_DateTimeValue) Then
                Dim dt As DateTime = m_DateTimeValue
                If m_Stencil = Stencils.HHMM12 _
                Or m_Stencil = Stencils.HHMM24 _
                Or m_Stencil = Stencils.HHMMSS12 _
                Or m_Stencil = Stencils.HHMMSS24 Then
                    ' The short time text is not shown: the stencils below build the time text.
                    m_DateTimeString = dt.ToShortTimeString()
                Else
                    ' Whether the default value blanks the box depends on the culture's short date
                    ' pattern. A yyyy-MM-dd pattern gives "0001-01-01" and M/d/yyyy gives
                    ' "1/1/0001", and both are caught below. A dd.MM.yyyy pattern gives
                    ' "01.01.0001", which no test matches, so that value goes on to the Select and
                    ' is formatted as year 1.
                    m_DateTimeString = dt.ToShortDateString()
                End If
                ' A default DateTime (year 0001, January 1) counts as no value and shows an empty
                ' box. Only the date texts are matched, so under a time stencil that value still
                ' shows as a time.
                If m_DateTimeString = "0001-01-01" _
                Or m_DateTimeString = "0001/01/01" _
                Or m_DateTimeString = "0001" & m_Delimiter & "01" & m_Delimiter & "01" _
                Or m_DateTimeString = "1-1-0001" _
                Or m_DateTimeString = "1/1/0001" _
                Or m_DateTimeString = "1" & m_Delimiter & "1" & m_Delimiter & "0001" Then
                    ' Only the text is cleared. The field keeps the default DateTime, and
                    ' AMPM.Text keeps whatever it last showed.
                    m_DateTimeString = String.Empty
                Else
                    ' Each case builds the text from m_Delimiter as it is now, so changing
                    ' DelimiterChar afterwards leaves the shown text alone until DateTimeValue is
                    ' assigned again.
                    Select Case m_Stencil
                        Case Stencils.DDMMYYYY, Stencils.DDMMYY
                            ' The two-digit year keeps the last two digits of a four-digit year.
                            ' For 5 March 2024 with "/", DDMMYYYY gives "05/03/2024" and DDMMYY
                            ' gives "05/03/24". Years with fewer than four digits stay whole.
                            m_DateTimeString = CStr(dt.Day).PadLeft(2, "0"c) + m_Delimiter + CStr(dt.Month).PadLeft(2, "0"c) + m_Delimiter + IIf(m_Stencil = Stencils.DDMMYYYY, CStr(dt.Year), IIf(Len(CStr(dt.Year)) = 4, Mid(CStr(dt.Year), 3), CStr(dt.Year)))
                        ' The same rules apply with the month first: 5 March 2024 with "-" gives
                        ' "03-05-2024" under MMDDYYYY and "03-05-24" under MMDDYY.
                        Case Stencils.MMDDYYYY, Stencils.MMDDYY
                            ' IIf evaluates both of its branches. That costs nothing here, because
                            ' Mid from position 3 of a year shorter than three digits returns an
                            ' empty string instead of throwing.
                            m_DateTimeString = CStr(dt.Month).PadLeft(2, "0"c) + m_Delimiter + CStr(dt.Day).PadLeft(2, "0"c) + m_Delimiter + IIf(m_Stencil = Stencils.MMDDYYYY, CStr(dt.Year), IIf(Len(CStr(dt.Year)) = 4, Mid(CStr(dt.Year), 3), CStr(dt.Year)))
                        Case Stencils.YYYYMMDD
                            ' The year is not padded, so year 987 gives "987/01/02".
                            m_DateTimeString = CStr(dt.Year) & m_Delimiter & CStr(dt.Month).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Day).PadLeft(2, "0"c)
                        Case Stencils.HHMM12
                            ' Hours from 12 on are PM, whatever clock the culture's short time uses.
                            If dt.Hour >= 12 Then
                                ' AMPM.Text is written even while the label is hidden. The 24-hour
                                ' cases never touch it.
                                AMPM.Text = "PM"
                                ' Afternoon hours drop by 12, so 13:05 gives "01:05" and 12:30
                                ' stays "12:30".
                                m_DateTimeString = CStr(dt.Hour - IIf(dt.Hour > 12, 12, 0)).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Minute).PadLeft(2, "0"c)
                            Else
                                ' Hours 1 to 11 keep their value, so 09:40 gives "09:40" with AM.
                                AMPM.Text = "AM"
                                ' Midnight's hour shows as 12, so 00:15 gives "12:15".
                                m_DateTimeString = CStr(IIf(dt.Hour = 0, 12, dt.Hour)).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Minute).PadLeft(2, "0"c)
                            End If
                        Case Stencils.HHMM24
                            ' The 24-hour forms pad to two digits and keep the hour as it is, so
                            ' 07:03 gives "07:03" and 23:10 gives "23:10".
                            m_DateTimeString = CStr(dt.Hour).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Minute).PadLeft(2, "0"c)
                        ' The same 12-hour rule applies with seconds appended: 23:59:08 gives
                        ' "11:59:08" with PM, and 00:00:30 gives "12:00:30" with AM.
                        Case Stencils.HHMMSS12
                            If dt.Hour >= 12 Then
                                AMPM.Text = "PM"
                                m_DateTimeString = CStr(dt.Hour - IIf(dt.Hour > 12, 12, 0)).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Minute).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Second).PadLeft(2, "0"c)
                            Else
                                AMPM.Text = "AM"
                                m_DateTimeString = CStr(IIf(dt.Hour = 0, 12, dt.Hour)).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Minute).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Second).PadLeft(2, "0"c)
                            End If
                        ' Seconds are padded like minutes, so 14:03:07 gives "14:03:07".
                        Case Stencils.HHMMSS24
                            m_DateTimeString = CStr(dt.Hour).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Minute).PadLeft(2, "0"c) & m_Delimiter & CStr(dt.Second).PadLeft(2, "0"c)
                    End Select
                End If
                ' Me.Text keeps the formatted value as well, because Load copies Me.Text into box.
                Me.Text = m_DateTimeString
                ' Writing box.Text raises box.TextChanged when the text differs, and
                ' box_TextChanged turns that into ValueChanged, so every assignment that changes
                ' the shown text notifies subscribers.
                box.Text = m_DateTimeString
            End If
        End Set
    End Property

    'AMPM label
#Region "AMPM Control"
    '------------------------------------------------------------------------------------------------
#Region "AMPM Control Events"
    '------------------------------------------------------------------------------------------------
    'AMPM label Events:

    Public Event AMPMClick As AMPMClickEventHandler
    ''' <summary>
    ''' Like AMPMClick, each AMPM event is raised only by the matching AMPM_ handler further down,
    ''' with the DateTimeBox as sender. The label has no key events, so none are offered.
    ''' </summary>
    Public Event AMPMDoubleClick As AMPMDoubleClickEventHandler
    Public Event AMPMEnter As AMPMEnterEventHandler
    Public Event AMPMGotFocus As AMPMGotFocusEventHandler
    Public Event AMPMLeave As AMPMLeaveEventHandler
    Public Event AMPMLostFocus As AMPMLostFocusEventHandler
    Public Event AMPMMouseDown As AMPMMouseDownEventHandler
    Public Event AMPMMouseEnter As AMPMMouseEnterEventHandler
    Public Event AMPMMouseHover As AMPMMouseHoverEventHandler
    Public Event AMPMMouseLeave As AMPMMouseLeaveEventHandler
    Public Event AMPMMouseMove As AMPMMouseMoveEventHandler
    Public Event AMPMMouseUp As AMPMMouseUpEventHandler

#End Region
    '------------------------------------------------------------------------------------------------
#End Region

    'inherit
#Region "Inherit"
    'Box Events
    Public Shadows Event Click As ClickEventHandler
    ''' <summary>
    ''' Shadows hides the inherited event of the same name only for code holding a DateTimeBox
    ''' reference. Code that subscribes through a Control or UserControl reference attaches to the
    ''' base event, which these handlers never raise.
    ''' </summary>
    Public Shadows Event DoubleClick As DoubleClickEventHandler
    ''' <summary>
    ''' The new name leaves the inherited Enter event in place beside this one. box_Enter raises
    ''' this one.
    ''' </summary>
    Public Shadows Event boxEnter As boxEnterEventHandler
    Public Shadows Event GotFocus As GotFocusEventHandler
    Public Shadows Event Leave As LeaveEventHandler
    Public Shadows Event LostFocus As LostFocusEventHandler
    Public Shadows Event MouseDown As MouseDownEventHandler
    Public Shadows Event MouseEnter As MouseEnterEventHandler
    Public Shadows Event MouseHover As MouseHoverEventHandler
    Public Shadows Event MouseLeave As MouseLeaveEventHandler
    Public Shadows Event MouseMove As MouseMoveEventHandler
    Public Shadows Event MouseUp As MouseUpEventHandler
    Public Shadows Event MouseWheel As MouseWheelEventHandler
    ''' <summary>
    ''' This event is raised from box.TextChanged, so it fires on each change of the text,
    ''' keystrokes included. It does not fire when DateTimeValue is assigned without changing the
    ''' text.
    ''' </summary>
    Public Shadows Event ValueChanged As ValueChangedEventHandler
    Public Shadows Event Invalidated As InvalidatedEventHandler
    Public Shadows Event KeyDown As KeyDownEventHandler
    Public Shadows Event KeyPress As KeyPressEventHandler
    Public Shadows Event KeyUp As KeyUpEventHandler
    ''' <summary>
    ''' Layout and Move report box's own layout and position inside this control, not this control's
    ''' position on its parent.
    ''' </summary>
    Public Shadows Event Layout As LayoutEventHandler
    Public Shadows Event Move As MoveEventHandler
    Public Shadows Event RightToLeftChanged As RightToLeftChangedEventHandler
    Public Shadows Event Validated As ValidatedEventHandler
    Public Shadows Event VisibleChanged As VisibleChangedEventHandler
#End Region

    ''' <summary>
    ''' Copies this control's settings to box and AMPM at the time it runs. If any step throws, the
    ''' steps after it are skipped.
    ''' </summary>
    Private Sub DateTimeBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load runs once, before the control is first shown, so the copies below take the values
        ' set up to then. The public fields, and properties whose setters do not forward to box or
        ' AMPM, reach them only here.
        Try
            With Me.box
                .DelimiterChar = Me.DelimiterChar
                .DateTimeFormat = Me.DateTimeFormat
                .notEmptyOnly = Me.notEmptyOnly
                .ProblemColor = Me.ProblemColor
                .DefaultValue = Me.DefaultValue
                .ErrMessageVisible = Me.ErrMessageVisible
                .ErrMessageNumericOnly = Me.ErrMessageNumericOnly
                .ErrMessageMaxMonths = Me.ErrMessageMaxMonths
                .ErrMessageMaxMinutes = Me.ErrMessageMaxMinutes
                .ErrMessageMaxHours = Me.ErrMessageMaxHours
                .ErrMessageRightDay = Me.ErrMessageRightDay
                .ErrMessageYearsStart = Me.ErrMessageYearsStart
                ' box takes box_BackColor here, while the UserControl's own BackColor is replaced
                ' by the parent's at the end.
                .BackColor = Me.box_BackColor
                .BackgroundImage = Me.BackgroundImage
                .AccessibleDescription = Me.AccessibleDescription
                .AllowDrop = Me.AllowDrop
                .Anchor = Me.Anchor
                .BorderStyle = Me.Borderstyle
                .ContextMenu = Me.ContextMenu
                .Cursor = Me.Cursor
                .Enabled = Me.Enabled
                .Font = Me.Font
                .ForeColor = Me.ForeColor
                ' HideSelection, Modified and Read_only are plain fields with no setter, so
                ' changing them after Load has no effect on box.
                .HideSelection = Me.HideSelection
                .Modified = Me.Modified
                .ReadOnly = Me.Read_only
                .Text = Me.Text

            End With
            'AMPM
#Region "AMPM Properties"
            ' The AMPM fields hold their type defaults until set. AMPM_Enabled starts False, so
            ' unless that property was set to True, this block disables the label.
            With Me.AMPM
                .BackColor = Me.AMPM_BackColor
                .BackgroundImage = Me.AMPM_BackgroundImage
                .BorderStyle = Me.AMPM_BorderStyle
                .Cursor = Me.AMPM_Cursor
                .Enabled = Me.AMPM_Enabled
                .FlatStyle = Me.AMPM_FlatStyle
                .Font = Me.AMPM_Font
                .ForeColor = Me.AMPM_ForeColor
                .Image = Me.AMPM_Image
            End With
#End Region

            ' The date-picker button appears only for the four-digit-year date stencils, and AMPM
            ' only for the 12-hour stencils. For other stencils their visibility is left as it
            ' was.
            If m_Stencil = Stencils.DDMMYYYY _
            Or m_Stencil = Stencils.MMDDYYYY _
            Or m_Stencil = Stencils.YYYYMMDD Then
                ' box, first in Controls and docked Fill, gets the width left after the
                ' right-docked controls, so a visible button narrows the text area.
                Me.BTN.Dock = DockStyle.Right
                ' UseDateTimePicker only stores its value, so this is the one place it takes
                ' effect. Changing it after Load leaves the button as it is.
                Me.BTN.Visible = m_ShowDatePicker
            Else
                If m_Stencil = Stencils.HHMM12 _
                    Or m_Stencil = Stencils.HHMMSS12 Then
                    Me.AMPM.Visible = True
                End If
            End If

            ' The control takes its parent's background colour. With no parent this throws, and the
            ' catch below takes it.
            Me.BackColor = Me.Parent.BackColor
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each box handler raises the matching event with Me as sender, so subscribers see the
    ''' DateTimeBox and not the inner box.
    ''' </summary>
    Private Sub box_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.Click
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub box_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.DoubleClick
        RaiseEvent DoubleClick(Me, e)
    End Sub

    Private Sub box_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.Enter
        RaiseEvent boxEnter(Me, e)
    End Sub

    Private Sub box_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.GotFocus
        RaiseEvent GotFocus(Me, e)
    End Sub

    Private Sub box_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.Leave
        RaiseEvent Leave(Me, e)
    End Sub

    Private Sub box_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.LostFocus
        RaiseEvent LostFocus(Me, e)
    End Sub

    Private Sub box_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub

    Private Sub box_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.MouseHover
        RaiseEvent MouseHover(Me, e)
    End Sub

    Private Sub box_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.MouseLeave
        RaiseEvent MouseLeave(Me, e)
    End Sub

    Private Sub box_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles box.MouseMove
        ' The MouseEventArgs is passed on unchanged, so X and Y are in box's client coordinates,
        ' not the DateTimeBox's.
        RaiseEvent MouseMove(Me, e)
    End Sub

    Private Sub box_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles box.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    ''' <summary>
    ''' Only box's own invalidations arrive here. Invalidating the DateTimeBox itself raises the
    ''' inherited event, not this one.
    ''' </summary>
    Private Sub box_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles box.Invalidated
        RaiseEvent Invalidated(Me, e)
    End Sub

    Private Sub box_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles box.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub

    Private Sub box_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles box.KeyPress
        ' The subscriber gets the same KeyPressEventArgs instance box is processing, so any
        ' Handled value it sets is seen by box afterwards.
        RaiseEvent KeyPress(Me, e)
    End Sub

    Private Sub box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles box.KeyUp
        RaiseEvent KeyUp(Me, e)
    End Sub

    Private Sub box_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles box.Layout
        RaiseEvent Layout(Me, e)
    End Sub

    Private Sub box_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles box.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub

    Private Sub box_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles box.MouseWheel
        RaiseEvent MouseWheel(Me, e)
    End Sub

    Private Sub box_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.Move
        RaiseEvent Move(Me, e)
    End Sub

    Private Sub box_RightToLeftChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.RightToLeftChanged
        RaiseEvent RightToLeftChanged(Me, e)
    End Sub

    Private Sub box_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.TextChanged
        ' This also fires for text written by code, such as the DateTimeValue setter and the Text
        ' copy in Load.
        RaiseEvent ValueChanged(Me, e)
    End Sub

    Private Sub box_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.Validated
        RaiseEvent Validated(Me, e)
    End Sub

    Private Sub box_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles box.VisibleChanged
        RaiseEvent VisibleChanged(Me, e)
    End Sub

    ''' <summary>
    ''' The AMPM label's handlers raise the AMPM events in the same way, with Me as sender.
    ''' </summary>
    Private Sub AMPM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMPM.Click
        ' The label is visible only under the two 12-hour stencils and, after Load, enabled only
        ' if AMPM_Enabled is True. A hidden or disabled label gets no mouse input, so these events
        ' come only in that case.
        RaiseEvent AMPMClick(Me, e)
    End Sub

    Private Sub AMPM_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMPM.DoubleClick
        RaiseEvent AMPMDoubleClick(Me, e)
    End Sub

    Private Sub AMPM_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMPM.Enter
        RaiseEvent AMPMEnter(Me, e)
    End Sub

    Private Sub AMPM_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMPM.GotFocus
        RaiseEvent AMPMGotFocus(Me, e)
    End Sub

    Private Sub AMPM_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMPM.Leave
        RaiseEvent AMPMLeave(Me, e)
    End Sub

    Private Sub AMPM_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMPM.LostFocus
        RaiseEvent AMPMLostFocus(Me, e)
    End Sub

    Private Sub AMPM_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AMPM.MouseDown
        RaiseEvent AMPMMouseDown(Me, e)
    End Sub

    Private Sub AMPM_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMPM.MouseEnter
        RaiseEvent AMPMMouseEnter(Me, e)
    End Sub

    Private Sub AMPM_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMPM.MouseHover
        RaiseEvent AMPMMouseHover(Me, e)
    End Sub

    Private Sub AMPM_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMPM.MouseLeave
        RaiseEvent AMPMMouseLeave(Me, e)
    End Sub

    Private Sub AMPM_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AMPM.MouseMove
        RaiseEvent AMPMMouseMove(Me, e)
    End Sub

    Private Sub AMPM_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AMPM.MouseUp
        RaiseEvent AMPMMouseUp(Me, e)
    End Sub
End Class
