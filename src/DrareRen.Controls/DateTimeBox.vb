' A UserControl that combines a DateTimeMaskedEdit filling its area, a right-docked AM/PM label
' and a hidden calendar button. Most public properties keep their value in a private backing field
' and push it to the edit box or the label from the setter, so the getter returns the last value
' assigned and not what the child control currently shows. DateTimeFormat also decides whether the
' AM/PM label is visible. Clicking the button opens a modal calendar form next to the edit box,
' seeded from DateTimeValue, and writes the chosen date back to DateTimeValue when the form
' closes.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

<DefaultProperty("DateTimeBox"), ToolboxBitmap(GetType(DateTimeBox), "DrareRen.Controls.DateTimeBox.bmp"), ToolboxItem(True)> _
Partial Public Class DateTimeBox
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The masked edit that receives almost every forwarded setting. It is only created in
    ''' InitializeComponent, so any property setter that runs before that call would fail on a null
    ''' reference.
    ''' </summary>
    Private WithEvents box As DateTimeMaskedEdit
    Private WithEvents AMPM As System.Windows.Forms.Label
    Private WithEvents BTN As DataGridBtn
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent has to run first because each assignment below goes through a setter
    ''' that writes to box or AMPM.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The values the DefaultValue attributes below declare.
        DelimiterChar = "/"
        ErrMessageVisible = True
        ' Assigned last, so its setter also sets the AM/PM label's visibility; DDMMYYYY is not one
        ' of the two 12-hour stencils, so the label stays hidden.
        DateTimeFormat = Stencils.DDMMYYYY
    End Sub

#Region " Designer Code "
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        '### DateTimeBox
        box = New DateTimeMaskedEdit
        Me.Height = box.Height
        Me.Width = box.Width

        '### AMPM label
        AMPM = New System.Windows.Forms.Label

        '### BTN
        BTN = New DataGridBtn


        Me.Controls.AddRange(New System.Windows.Forms.Control() {box, AMPM, BTN})
        Me.SuspendLayout()

        '### DateTimeBox
        box.Dock = System.Windows.Forms.DockStyle.Fill
        box.Visible = True

        '### AMPM
        AMPM.Dock = System.Windows.Forms.DockStyle.Right
        AMPM.Width = 23
        AMPM.Text = "AM"
        AMPM.Visible = False

        With BTN
            .Visible = False
            .Height = 15
            .Width = 15
            .Image = Nothing
            .Refresh()
            Dim im As New images
            .Image = im.StringImage(im.gif0)
        End With

        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Pressing the button shows the calendar as a modal dialog placed under the edit box, or above
    ''' it when there is too little room below, then copies the picked date back into the control.
    ''' </summary>
    Private Sub BTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN.Click
        ' If the button can't take focus, it is hidden and the dialog is not opened.
        Try
            BTN.Select()
        Catch ex As Exception
            BTN.Visible = False
            Return
        End Try
        Dim im As New images
        Try
            ' The pressed state and the gif2 image mark the button as down while the dialog is
            ' open.
            BTN.Clicked = True
            BTN.Image = im.StringImage(im.gif2)
            Dim f As New frmCalendar
            With f
                ' y is the height expected for the popup, used to decide whether it fits below the
                ' box.
                Dim y As Integer = .Height

                ' On short screens the popup height is estimated as half the screen height minus
                ' 50. For example, a height of 480 gives 480 / 2 - 50 = 190; the division yields a
                ' Double that is rounded to Integer on assignment.
                If SystemInformation.VirtualScreen.Height < 550 Then
                    y = SystemInformation.VirtualScreen.Height / 2 - 50
                End If
                ' Because box is docked with Fill, its Location is normally (0,0), which makes the
                ' box.Top and box.Left corrections below zero.
                Dim p As Point = box.Location

                ' PointToScreen treats p as a point inside box, so subtracting box.Top yields the
                ' box's top edge in screen coordinates, and adding its height places the form just
                ' under it. Example: screen top 300 and height 20 give Top = 320.
                .Top = box.PointToScreen(p).Y - box.Top + box.Height
                ' When the space left below Top is no more than y, the form is moved above the box
                ' instead. Example: screen height 768, Top 700, y 300: 68 <= 300, so Top = 680 -
                ' 300 = 380.
                If SystemInformation.VirtualScreen.Height - .Top <= y Then
                    .Top = box.PointToScreen(p).Y - box.Top - y
                End If

                ' The popup's left edge is aligned with the box's left edge on screen.
                .Left = box.PointToScreen(p).X - box.Left

                ' The calendar opens on the current value; whatever SelectedDate holds after the
                ' dialog closes is written back, even if the user made no change.
                .SelectedDate = DateTimeValue
                .ShowDialog()
                ' The pressed state and the gif2 image are undone once ShowDialog returns,
                ' or below when an exception is swallowed.
                BTN.Clicked = False
                BTN.Image = im.StringImage(im.gif0)
                DateTimeValue = .SelectedDate
                ' Selecting all the text and refocusing lets the next keystrokes replace the whole
                ' date.
                box.SelectAll()
                box.Focus()
            End With
            ' A form shown with ShowDialog is not released by closing it.
            f.Dispose()
        Catch ex As Exception
            BTN.Clicked = False
            BTN.Image = im.StringImage(im.gif0)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Disposes the components container when called from Dispose(). The base class then disposes
    ''' the child controls held in Controls, which include box, AMPM and BTN.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Changing the stencil also changes the edit box's mask format, and it controls whether the
    ''' AM/PM label is shown.
    ''' </summary>
    <Browsable(True), Category("Appearance"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
              Description("Define date/time format"), DefaultValue(0)> Public Property DateTimeFormat() As Stencils
        Get
            Return m_Stencil
        End Get
        Set(ByVal value As Stencils)
            m_Stencil = value
            box.DateTimeFormat = m_Stencil
            ' The first = is an assignment and the next two are comparisons, so the label is shown
            ' only for HHMM12 or HHMMSS12; any other stencil hides it. The label's text is fixed
            ' at "AM" in InitializeComponent and is not changed here.
            AMPM.Visible = m_Stencil = Stencils.HHMM12 Or m_Stencil = Stencils.HHMMSS12
        End Set
    End Property

    Private m_Stencil As Stencils

    <Browsable(True), Category("Appearance"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
       Description("Define separator char"), DefaultValue("/")> Public Property DelimiterChar() As String
        Get
            Return m_Delimiter
        End Get
        Set(ByVal value As String)
            m_Delimiter = value
            ' The separator is stored here and passed to the edit box, which uses it when it
            ' builds its mask.
            box.DelimiterChar = m_Delimiter
        End Set
    End Property
    Private m_Delimiter As String

    <Browsable(True), Category("Values"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
       Description("Define if DateTime Box cannot be blank"), DefaultValue(False)> Public Property notEmptyOnly() As Boolean
        Get
            Return _notEmptyOnly
        End Get
        Set(ByVal value As Boolean)
            _notEmptyOnly = value

            ' Stored here and also passed to the edit box, which applies it.
            box.notEmptyOnly = _notEmptyOnly
        End Set
    End Property
    Private _notEmptyOnly As Boolean

    ''' <summary>
    ''' With no DefaultValue attribute, the backing field starts as Color.Empty, and the edit box
    ''' keeps its own colour until this setter runs.
    ''' </summary>
    <Browsable(True), Category("Appearance"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
     Description("Define background color for DateTime box")> Public Property box_BackColor() As System.Drawing.Color
        Get
            Return _box_BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _box_BackColor = value
            box.BackColor = _box_BackColor
        End Set
    End Property
    Private _box_BackColor As System.Drawing.Color

    <Browsable(True), Category("Appearance"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
        Description("Use Date Picker within DateTime box or not")> Public Property UseDateTimePicker() As Boolean
        Get
            Return m_ShowDatePicker
        End Get
        Set(ByVal value As Boolean)
            ' Only the backing field is written; the shown code does not change BTN's visibility
            ' when this value changes.
            m_ShowDatePicker = value
        End Set
    End Property
    Private m_ShowDatePicker As Boolean

    <Browsable(True), Category("Appearance"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define warning color for DateTime box")> Public Property ProblemColor() As System.Drawing.Color
        Get
            Return _ProblemColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _ProblemColor = value
            ' Passed to the edit box, which uses it as its warning colour.
            box.ProblemColor = _ProblemColor
        End Set
    End Property
    Private _ProblemColor As System.Drawing.Color

    ''' <summary>
    ''' Inside the attribute lists, DefaultValue still resolves to DefaultValueAttribute, so this
    ''' property's name does not clash with the attribute.
    ''' </summary>
    <Browsable(True), Category("Values"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define default value for DateTime box")> Public Property DefaultValue() As String
        Get
            Return _DefaultValue
        End Get
        Set(ByVal value As String)
            _DefaultValue = value
            ' The string is passed through unchanged; the edit box interprets it.
            box.DefaultValue = _DefaultValue
        End Set
    End Property
    Private _DefaultValue As String

    <Browsable(True), Category("Appearance"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("DateTime box Border style")> Public Property Borderstyle() As BorderStyle
        Get
            ' Reports the backing field, which is BorderStyle.None (0) until the setter runs,
            ' whatever border the edit box actually has.
            Return _Borderstyle
        End Get
        Set(ByVal value As BorderStyle)
            _Borderstyle = value
            box.BorderStyle = _Borderstyle
        End Set
    End Property
    Private _Borderstyle As BorderStyle

    <Browsable(True), Category("Messages"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define if Error Messages are Visible in DateTime box"), DefaultValue(True)> Public Property ErrMessageVisible() As Boolean
        Get
            Return _ErrMessageVisible
        End Get
        Set(ByVal value As Boolean)
            _ErrMessageVisible = value
            ' Turns the edit box's error messages on or off; the constructor sets it to True.
            box.ErrMessageVisible = _ErrMessageVisible
        End Set
    End Property
    Private _ErrMessageVisible As Boolean

#Region "     Errors        "

    ''' <summary>
    ''' Each message property in this region stores its text and passes it to the edit box, which
    ''' selects and shows the message that matches the failed check.
    ''' </summary>
    <Browsable(True), Category("Messages"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define Error Message"), DefaultValue("")> Public Property ErrMessageNumericOnly() As String
        Get
            Return _ErrMessageNumericOnly
        End Get
        Set(ByVal value As String)
            _ErrMessageNumericOnly = value
            box.ErrMessageNumericOnly = _ErrMessageNumericOnly
        End Set
    End Property
    Private _ErrMessageNumericOnly As String

    <Browsable(True), Category("Messages"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define Error Message"), DefaultValue("")> Public Property ErrMessageMaxMonths() As String
        Get
            Return _ErrMessageMaxMonths
        End Get
        Set(ByVal value As String)
            _ErrMessageMaxMonths = value
            box.ErrMessageMaxMonths = _ErrMessageMaxMonths
        End Set
    End Property
    Private _ErrMessageMaxMonths As String
    <Browsable(True), Category("Messages"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define Error Message"), DefaultValue("")> Public Property ErrMessageMaxMinutes() As String
        Get
            Return _ErrMessageMaxMinutes
        End Get
        Set(ByVal value As String)
            _ErrMessageMaxMinutes = value
            box.ErrMessageMaxMinutes = _ErrMessageMaxMinutes
        End Set
    End Property
    Private _ErrMessageMaxMinutes As String

    <Browsable(True), Category("Messages"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define Error Message"), DefaultValue("")> Public Property ErrMessageMaxHours() As String
        Get
            Return _ErrMessageMaxHours
        End Get
        Set(ByVal value As String)
            _ErrMessageMaxHours = value
            box.ErrMessageMaxHours = _ErrMessageMaxHours
        End Set
    End Property
    Private _ErrMessageMaxHours As String

    <Browsable(True), Category("Messages"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define Error Message"), DefaultValue("")> Public Property ErrMessageRightDay() As String
        Get
            Return _ErrMessageRightDay
        End Get
        Set(ByVal value As String)
            _ErrMessageRightDay = value
            box.ErrMessageRightDay = _ErrMessageRightDay
        End Set
    End Property
    Private _ErrMessageRightDay As String

    <Browsable(True), Category("Messages"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define Error Message"), DefaultValue("")> Public Property ErrMessageYearsStart() As String
        Get
            Return _ErrMessageYearsStart
        End Get
        Set(ByVal value As String)
            _ErrMessageYearsStart = value
            box.ErrMessageYearsStart = _ErrMessageYearsStart
        End Set
    End Property
    Private _ErrMessageYearsStart As String

#End Region

    ''' <summary>
    ''' These are plain public fields rather than properties, so a property grid does not list them,
    ''' and no member of this class reads or writes them.
    ''' </summary>
    Public HideSelection As Boolean
    Public Modified As Boolean
    Public Read_only As Boolean

#Region "    AMPM"

    ''' <summary>
    ''' Each property in this region applies its value straight to the AM/PM label and keeps a copy
    ''' in its backing field.
    ''' </summary>
    <Browsable(True), Category("AMPM indicator"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
     Description("Define background color for DateTime box's AMPM indicator")> Public Property AMPM_BackColor() As System.Drawing.Color
        Get
            Return _AMPM_BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _AMPM_BackColor = value
            AMPM.BackColor = _AMPM_BackColor
        End Set
    End Property
    Private _AMPM_BackColor As System.Drawing.Color

    <Browsable(True), Category("AMPM indicator"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
  Description("Define foreground color for DateTime box's AMPM indicator")> Public Property AMPM_ForeColor() As System.Drawing.Color
        Get
            Return _AMPM_ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _AMPM_ForeColor = value
            AMPM.ForeColor = _AMPM_ForeColor
        End Set
    End Property
    Private _AMPM_ForeColor As System.Drawing.Color

    <Browsable(True), Category("AMPM indicator"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define Image for DateTime box's AMPM indicator")> Public Property AMPM_Image() As System.Drawing.Image
        Get
            Return _AMPM_Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            _AMPM_Image = value
            AMPM.Image = _AMPM_Image
        End Set
    End Property
    Private _AMPM_Image As System.Drawing.Image

    <Browsable(True), Category("AMPM indicator"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
         Description("Define background Image for DateTime box's AMPM indicator")> Public Property AMPM_BackgroundImage() As System.Drawing.Image
        Get
            Return _AMPM_BackgroundImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            _AMPM_BackgroundImage = value
            AMPM.BackgroundImage = _AMPM_BackgroundImage
        End Set
    End Property
    Private _AMPM_BackgroundImage As System.Drawing.Image

    <Browsable(True), Category("AMPM indicator"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("DateTime box's AMPM indicator Border style")> Public Property AMPM_BorderStyle() As BorderStyle
        Get
            Return _AMPM_BorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            _AMPM_BorderStyle = value
            AMPM.BorderStyle = _AMPM_BorderStyle
        End Set
    End Property
    Private _AMPM_BorderStyle As BorderStyle

    <Browsable(True), Category("AMPM indicator"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("DateTime box's AMPM indicator Cursor"), DefaultValue("")> Public Property AMPM_Cursor() As Cursor
        Get
            Return _AMPM_Cursor
        End Get
        Set(ByVal value As Cursor)
            _AMPM_Cursor = value
            AMPM.Cursor = _AMPM_Cursor
        End Set
    End Property
    Private _AMPM_Cursor As Cursor

    <Browsable(True), Category("AMPM indicator"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define if the AMPM indicator is enabled")> Public Property AMPM_Enabled() As Boolean
        Get
            ' The backing field starts as False, so this getter reports False while the label is
            ' still enabled, until the setter is first used.
            Return _AMPM_Enabled
        End Get
        Set(ByVal value As Boolean)
            _AMPM_Enabled = value
            AMPM.Enabled = _AMPM_Enabled
        End Set
    End Property
    Private _AMPM_Enabled As Boolean

    <Browsable(True), Category("AMPM indicator"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define AMPM indicator's Flat Style")> Public Property AMPM_FlatStyle() As FlatStyle
        Get
            Return _AMPM_FlatStyle
        End Get
        Set(ByVal value As FlatStyle)
            _AMPM_FlatStyle = value
            AMPM.FlatStyle = _AMPM_FlatStyle
        End Set
    End Property
    Private _AMPM_FlatStyle As FlatStyle

    <Browsable(True), Category("AMPM indicator"), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    Description("Define AMPM indicator's Font")> Public Property AMPM_Font() As System.Drawing.Font
        Get
            Return _AMPM_Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            ' The label keeps the font it inherits from its parent until a font is assigned here.
            _AMPM_Font = value
            AMPM.Font = _AMPM_Font
        End Set
    End Property
    Private _AMPM_Font As System.Drawing.Font
#End Region

    Private m_DateTimeString As String
    Private m_DateTimeValue As DateTime
End Class
