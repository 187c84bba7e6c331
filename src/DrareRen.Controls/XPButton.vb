' Draws a custom push button with rounded corners and gradient shading, and lets it replace a
' standard form button through IButtonControl. Mouse, key and focus handlers set ButtonState and
' invalidate, and OnPaint then picks a fill, edge lines and image treatment for the disabled,
' Normal, MouseOn or Clicked look and places the image and caption. OnParentChanged, which
' OnResize also calls, rebuilds the size-dependent corner rectangles, the clipping Region and
' every brush and pen through DefineBrushesPens. OnPaint draws with those shared fields, so it
' depends on one of those two handlers having run for the current size, and Dispose frees the
' fields through ReleaseBrushesPens.
Imports System.Windows.Forms

Imports System.ComponentModel

Imports Microsoft.Win32

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

<ToolboxItem(True)> _
<DefaultProperty("XPButton")> _
<ToolboxBitmapAttribute(GetType(XPButton), _
                    "DrareRen.Controls.XPButton.bmp")> _
Public Class XPButton
    Inherits System.Windows.Forms.Control
    Implements System.Windows.Forms.IButtonControl
    'Key Character
    Public PreProcessKey As Integer
    'Default
    Private IsDefault As Boolean
    'DialogResult
    Private DR As System.Windows.Forms.DialogResult
    'Button States
    Enum States
        ''' <summary>
        ''' Normal while the pointer is outside, MouseOn while hovering and after a left release,
        ''' Clicked from a left press or an Enter key press.
        ''' </summary>
        Normal = 0
        MouseOn = 1
        Clicked = 2
    End Enum

    ''' <summary>
    ''' Chooses where the image goes when both an image and text are present; with empty text the
    ''' image is centred whatever this value is.
    ''' </summary>
    Enum ImageAligns
        Left = 0
        Top = 1
        Bottom = 2
        Right = 3
    End Enum

    Private ButtonState As States
    Private ButtonImage As System.Drawing.Image

    Private ButtonImageAlign As ImageAligns
    ''' <summary>
    ''' DN holds two 2-pixel vertical strips at the inner left and right edges; UN holds eight 2x2
    ''' squares, two per corner. OnParentChanged sets both for the current size.
    ''' </summary>
    Private DN As Rectangle()
    Private UN As Rectangle()

    ''' <summary>
    ''' Gradient brushes, solid brushes and pens made by DefineBrushesPens; where a rectangle is
    ''' passed there, it is sized to the current control size.
    ''' </summary>
    Private WC1 As LinearGradientBrush
    Private WC2 As LinearGradientBrush
    Private WC3 As LinearGradientBrush
    Private WC4 As LinearGradientBrush
    Private WC5 As LinearGradientBrush
    Private WC6 As LinearGradientBrush
    Private WC7 As LinearGradientBrush

    Private BB1 As SolidBrush
    Private BB2 As SolidBrush
    Private BB3 As SolidBrush
    Private BB4 As SolidBrush
    Private BB5 As SolidBrush

    Private p1 As Pen
    Private p2 As Pen
    Private p3 As Pen
    Private p4 As Pen
    Private p5 As Pen
    Private p6 As Pen
    Private p7 As Pen
    Private p8 As Pen
    Private p9 As Pen
    Private p10 As Pen
    Private p11 As Pen
    Private p12 As Pen
    Private p13 As Pen
    Private p14 As Pen
    Private p15 As Pen
    Private p16 As Pen
    Private p17 As Pen
    Private p18 As Pen
    Private p19 As Pen
    Private p20 As Pen
    Private p21 As Pen
    Private p22 As Pen
    Private p23 As Pen
    Private p24 As Pen

    Private AppHref As String
    Private AppText As String
    Private AppText2 As String
    Private AppPath As String
    Private AppPath2 As String

    Private CurrentSettings As XPButton.ButtonSettings

    Private di As System.IO.DirectoryInfo
    Private dfi As System.IO.FileInfo()

    Private ArBaseUTC As Double

    Private BaseDate As DateSettings

    Public Sub New()
        ' An upper bound of 1 gives two elements and an upper bound of 7 gives eight, which are
        ' exactly the indices OnParentChanged fills.
        DN = New Rectangle(1) {}
        UN = New Rectangle(7) {}
        ' OnParentChanged gives the button a transparent BackColor.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' Default size is 75 by 23 pixels, the size used in the layout examples in OnPaint.
        Size = New Size(75, 23)
    End Sub

    <Description("Button caption text (String)")> _
    <Category("Values")> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    <Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            ' Only adds designer attributes; storage and change notification stay with the base
            ' Control.
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property

    <Browsable(True)> _
    <Category("Values")> _
    <Description("Picture on button (Image)")> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    Public Property Image() As Image
        Get
            Return ButtonImage
        End Get
        Set(ByVal Value As Image)
            ' Invalidate so the next paint lays out and draws the new image; the previous image is
            ' neither copied nor disposed here.
            ButtonImage = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 0 is ImageAligns.Left.
    ''' </summary>
    <DefaultValue(0)> _
    <Category("Values")> _
    <Description("Align image")> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    <Browsable(True)> _
    Public Property ImageAlign() As ImageAligns
        Get
            Return ButtonImageAlign
        End Get
        Set(ByVal Value As ImageAligns)
            ButtonImageAlign = Value
            Invalidate()
        End Set
    End Property

    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            ' OnPaint draws no focus rectangle; focus shows only in how the image is drawn.
            ShowFocusCues = False
        End Get
    End Property

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Brushes and pens are GDI+ objects, so they are released only when disposing managed
        ' resources.
        If disposing Then
            ReleaseBrushesPens()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        ButtonState = States.MouseOn
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        ' Leaving resets to Normal even if the left button is still held.
        ButtonState = States.Normal
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the left button presses the button; Focus lets Enter and the focus-dependent image
        ' drawing apply afterwards.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ButtonState = States.Clicked
            Focus()
            Invalidate()
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        ' Focused changes how OnPaint draws the image, so entering and leaving both repaint.
        Invalidate()
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        Invalidate()
        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Release returns to the hover look rather than Normal.
            ButtonState = States.MouseOn
            Invalidate()
        End If
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height

        Dim brushText As System.Drawing.Brush = New System.Drawing.SolidBrush(Me.ForeColor)
        Dim iX As Integer
        Dim iY As Integer
        ' Measured width centres the text horizontally; vertical centring uses Font.Height
        ' instead.
        Dim textWidth As Integer = e.Graphics.MeasureString(Text, Font).ToSize.Width
        Dim tp As Point

        iX = 0
        iY = 0

        If ButtonImage Is Nothing Then
            ' Example: w=75, h=23, text 40 wide, Font.Height 13 gives tp=(CInt(17.5), 5) = (18,
            ' 5), since CInt rounds halves to even.
            tp = New Point(CInt((w - textWidth) / 2), _
                           CInt((h - Font.Height) / 2))
        Else
            If Text.Length = 0 Then
                ' With no text the image is centred; tp is still set but an empty string is drawn
                ' there.
                iX = CInt((w - ButtonImage.Width) / 2)
                iY = CInt((h - ButtonImage.Height) / 2)
                tp = New Point(7 + ButtonImage.Width + 7, _
                           CInt((h - Font.Height) / 2))
            Else
                Select Case ButtonImageAlign
                    Case ImageAligns.Left
                        ' Left: 7-pixel margin, then the image, then 7 more pixels; a 16-pixel
                        ' image puts the text at x=30.
                        iX = 7
                        iY = CInt((h - ButtonImage.Height) / 2)
                        tp = New Point(7 + ButtonImage.Width + 7, _
                                   CInt((h - Font.Height) / 2))
                    Case ImageAligns.Right
                        ' Right: the image ends 7 pixels from the right edge and the text starts
                        ' at x=7 instead of being centred.
                        iX = w - 7 - ButtonImage.Width
                        iY = CInt((h - ButtonImage.Height) / 2)
                        tp = New Point(7, _
                                   CInt((h - Font.Height) / 2))
                    Case ImageAligns.Top
                        iX = CInt((w - ButtonImage.Width) / 2)
                        ' Top: the image sits 7 pixels from the top and the text 7 pixels below
                        ' it; Bottom mirrors this.
                        iY = 7
                        tp = New Point(CInt((w - textWidth) / 2), _
                                   7 + ButtonImage.Height + 7)
                    Case ImageAligns.Bottom
                        iX = CInt((w - ButtonImage.Width) / 2)
                        iY = h - 7 - ButtonImage.Height
                        tp = New Point(CInt((w - textWidth) / 2), _
                                   7)
                End Select
            End If
        End If

        e.Graphics.CompositingQuality = CompositingQuality.GammaCorrected

        ' The disabled look ignores ButtonState and draws a flat fill, plain border, corner
        ' squares and a greyed image.
        If Me.Enabled = False Then
            e.Graphics.FillRectangle(Me.BB5, 2, 2, w - 4, h - 4)

            e.Graphics.DrawLine(Me.p23, 3, 1, w - 4, 1)
            e.Graphics.DrawLine(Me.p23, 3, h - 2, w - 4, h - 2)
            e.Graphics.DrawLine(Me.p23, 1, 3, 1, h - 4)
            e.Graphics.DrawLine(Me.p23, w - 2, 3, w - 2, h - 4)
            e.Graphics.DrawLine(Me.p24, 1, 2, 2, 1)
            e.Graphics.DrawLine(Me.p24, 1, h - 3, 2, h - 2)
            e.Graphics.DrawLine(Me.p24, w - 2, 2, w - 3, 1)
            e.Graphics.DrawLine(Me.p24, w - 2, h - 3, w - 3, h - 2)
            e.Graphics.FillRectangles(Me.BB4, UN)
            If Not ButtonImage Is Nothing Then
                ' The enabled path reads ButtonImage while this one reads the Image property; both
                ' return the same field.
                ControlPaint.DrawImageDisabled(e.Graphics, Image, iX, iY, Me.BackColor)
            End If
            e.Graphics.DrawString(Text, Font, brushText, tp.X, tp.Y)
        Else
            ' WC1 covers the whole control first; each state then paints its face over it.
            e.Graphics.FillRectangle(Me.WC1, 0, 0, w, h)
            Select Case ButtonState
                Case States.Normal

                    ' Normal: the face stops 5 pixels above the bottom so p1 to p3 can draw three
                    ' bottom lines and p4, p5 two right-hand lines.
                    e.Graphics.FillRectangle(Me.WC2, 2, 2, w - 4, h - 7)

                    e.Graphics.DrawLine(Me.p1, 2, h - 5, w - 2, h - 5)
                    e.Graphics.DrawLine(Me.p2, 2, h - 4, w - 2, h - 4)
                    e.Graphics.DrawLine(Me.p3, 2, h - 3, w - 2, h - 3)

                    e.Graphics.DrawLine(Me.p4, w - 4, 4, w - 4, h - 5)
                    e.Graphics.DrawLine(Me.p5, w - 3, 4, w - 3, h - 5)

                    ' The default-button highlight is only drawn in Normal; MouseOn always draws
                    ' its own highlight with WC4 and p10 to p13.
                    If IsDefault Then

                        e.Graphics.FillRectangles(Me.WC3, DN)
                        e.Graphics.DrawLine(Me.p6, 2, 2, w - 3, 2)
                        e.Graphics.DrawLine(Me.p7, 2, 3, w - 3, 3)
                        e.Graphics.DrawLine(Me.p8, 2, h - 4, w - 3, h - 4)
                        e.Graphics.DrawLine(Me.p9, 2, h - 3, w - 3, h - 3)
                    End If

                Case States.MouseOn

                    e.Graphics.FillRectangle(Me.WC2, 2, 2, w - 4, h - 7)

                    ' Same as Normal except the bottom lines stop at w-4 instead of w-2.
                    e.Graphics.DrawLine(Me.p1, 2, h - 5, w - 4, h - 5)
                    e.Graphics.DrawLine(Me.p2, 2, h - 4, w - 4, h - 4)
                    e.Graphics.DrawLine(Me.p3, 2, h - 3, w - 4, h - 3)

                    e.Graphics.DrawLine(Me.p4, w - 4, 4, w - 4, h - 5)
                    e.Graphics.DrawLine(Me.p5, w - 3, 4, w - 3, h - 5)

                    e.Graphics.FillRectangles(Me.WC4, DN)
                    e.Graphics.DrawLine(Me.p10, 2, 2, w - 3, 2)
                    e.Graphics.DrawLine(Me.p11, 2, 3, w - 3, 3)
                    e.Graphics.DrawLine(Me.p12, 2, h - 4, w - 3, h - 4)
                    e.Graphics.DrawLine(Me.p13, 2, h - 3, w - 3, h - 3)

                Case States.Clicked

                    ' Clicked: the face starts at y=4 and the shading lines move to the left edge
                    ' (p17, p18), giving a pressed look.
                    e.Graphics.FillRectangle(Me.WC5, 2, 4, w - 4, h - 8)

                    e.Graphics.DrawLine(Me.p17, 2, 3, 2, h - 4)
                    e.Graphics.DrawLine(Me.p18, 3, 3, 3, h - 4)

                    e.Graphics.DrawLine(Me.p19, 2, 2, w - 3, 2)
                    e.Graphics.DrawLine(Me.p20, 2, 3, w - 3, 3)
                    e.Graphics.DrawLine(Me.p21, 2, h - 4, w - 3, h - 4)
                    e.Graphics.DrawLine(Me.p22, 2, h - 3, w - 3, h - 3)

            End Select

            ' Outline and corners are drawn after the state face so they overlay it: p15
            ' diagonals, p16 short corner diagonals, p14 straight edges, then BB1 fills the UN
            ' squares.
            e.Graphics.DrawLine(Me.p15, 1, 3, 3, 1)
            e.Graphics.DrawLine(Me.p15, w - 2, 3, w - 4, 1)
            e.Graphics.DrawLine(Me.p15, 1, h - 4, 3, h - 2)
            e.Graphics.DrawLine(Me.p15, w - 2, h - 4, w - 4, h - 2)
            e.Graphics.DrawLine(Me.p16, 1, 2, 2, 1)
            e.Graphics.DrawLine(Me.p16, 1, h - 3, 2, h - 2)
            e.Graphics.DrawLine(Me.p16, w - 2, 2, w - 3, 1)
            e.Graphics.DrawLine(Me.p16, w - 2, h - 3, w - 3, h - 2)
            e.Graphics.DrawLine(Me.p14, 3, 1, w - 4, 1)
            e.Graphics.DrawLine(Me.p14, 3, h - 2, w - 4, h - 2)
            e.Graphics.DrawLine(Me.p14, 1, 3, 1, h - 4)
            e.Graphics.DrawLine(Me.p14, w - 2, 3, w - 2, h - 4)
            e.Graphics.FillRectangles(Me.BB1, UN)

            If Not ButtonImage Is Nothing Then
                ' Or evaluates both sides; the image is drawn unaltered while hovered or focused,
                ' including while Clicked if focused.
                If ButtonState = States.MouseOn Or Focused Then
                    e.Graphics.DrawImage(Image, iX, iY)
                Else
                    Dim ia As ImageAttributes = New ImageAttributes()
                    ' Otherwise it is drawn through a gamma of 0.6 into a rectangle of its own
                    ' pixel size, so it is not scaled.
                    ia.SetGamma(0.6F)
                    Dim r As Rectangle = New Rectangle(iX, iY, _
                                            Image.Width, Image.Height)

                    e.Graphics.DrawImage(Image, r, 0, 0, Image.Width, Image.Height, _
                                GraphicsUnit.Pixel, ia)
                    ia.Dispose()

                End If
            End If


            e.Graphics.DrawString(Text, Font, brushText, tp.X, tp.Y)

        End If
        ' The text brush is made from ForeColor on each paint and disposed here.
        brushText.Dispose()

    End Sub

    Private Function ReadRegistry(ByVal ss As String) As ButtonSettings

        ' Fills a ButtonSettings with ss as Path plus the control's current colours and size, with
        ' Enabled and Visible set True.
        Dim r As ButtonSettings = New ButtonSettings(ss)
        With r
            .BackColor = Me.BackColor
            .ForeColor = Me.ForeColor
            .Enabled = True
            .Width = Me.Width
            .Height = Me.Height
            .Visible = True
        End With
        Return r

    End Function

    Private Function ReadRegistry0(ByVal ss As String) As ButtonSettings

        Dim r As ButtonSettings = New ButtonSettings(ss)
        With r
            ' Path is set from ss by the constructor and then replaced by the current user's
            ' Recent folder; colours are fixed rather than copied from the control.
            .Path = System.Environment.GetFolderPath(Environment.SpecialFolder.Recent)
            .BackColor = Color.Lavender
            .ForeColor = Color.DarkBlue
            .Enabled = True
            .Width = Me.Width
            .Height = Me.Height
            .Visible = True
        End With
        Return r

    End Function

    Private Function ReadRegistry1(ByVal ss As String) As DateSettings

        Dim r As DateSettings
        With r
            .Days = CInt((Date.DaysInMonth(Year(Now), Month(Now)) + ArBaseUTC) * ArBaseUTC)
            Dim ss1 As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Recent)
            .BackColor = Me.BackColor
            .ForeColor = Me.ForeColor
            .Enabled = True
            .Width = Me.Width
            .Height = Me.Height
            .Visible = True
        End With
        Return r

    End Function

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)

        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height

        With Me
            ' Reassigns the same bounds before the size-dependent geometry is rebuilt.
            .Bounds = New Rectangle(Left, Top, w, h)
            ' Example h=23: each strip spans y=4 to y=18, 15 pixels high.
            .DN(0) = New Rectangle(2, 4, 2, h - 8)
            .DN(1) = New Rectangle(w - 4, 4, 2, h - 8)

            ' Pairs of offset 2x2 squares at each corner round off the outline.
            .UN(0) = New Rectangle(2, 1, 2, 2)
            .UN(1) = New Rectangle(1, 2, 2, 2)

            .UN(2) = New Rectangle(w - 4, 1, 2, 2)
            .UN(3) = New Rectangle(w - 3, 2, 2, 2)

            .UN(4) = New Rectangle(2, h - 3, 2, 2)
            .UN(5) = New Rectangle(1, h - 4, 2, 2)

            .UN(6) = New Rectangle(w - 4, h - 3, 2, 2)
            .UN(7) = New Rectangle(w - 3, h - 4, 2, 2)

        End With
        Dim x(11) As System.Drawing.Point
        ' The twelve points trace the full rectangle with a one-pixel step cut at every corner; as
        ' the Region it limits where the control paints and receives mouse input.
        x(0) = New System.Drawing.Point(1, 0)
        x(1) = New System.Drawing.Point(w - 1, 0)
        x(2) = New System.Drawing.Point(w - 1, 1)
        x(3) = New System.Drawing.Point(w, 1)
        x(4) = New System.Drawing.Point(w, h - 1)
        x(5) = New System.Drawing.Point(w - 1, h - 1)
        x(6) = New System.Drawing.Point(w - 1, h)
        x(7) = New System.Drawing.Point(1, h)
        x(8) = New System.Drawing.Point(1, h - 1)
        x(9) = New System.Drawing.Point(0, h - 1)
        x(10) = New System.Drawing.Point(0, 1)
        x(11) = New System.Drawing.Point(1, 1)
        Dim myGraphicsPath As System.Drawing.Drawing2D.GraphicsPath = _
            New System.Drawing.Drawing2D.GraphicsPath()
        myGraphicsPath.AddLines(x)
        myGraphicsPath.CloseFigure()
        Me.Region = New System.Drawing.Region(myGraphicsPath)
        myGraphicsPath.Dispose()

        ' Setting Transparent works only because the constructor enabled
        ' SupportsTransparentBackColor; without that style WinForms rejects the value.
        Me.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Transparent)

        ' The brushes and pens depend on the size just used, so they are rebuilt after the
        ' geometry.
        DefineBrushesPens()

        MyBase.OnParentChanged(e)

    End Sub

    Protected Overrides Sub OnKeyDown(ByVal ke As System.Windows.Forms.KeyEventArgs)
        ' KeyData includes modifiers, so only a bare Enter matches; it reuses OnMouseDown to show
        ' the Clicked look and take focus without raising Click.
        If ke.KeyData = Keys.Enter Then
            Me.OnMouseDown(New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 2, 2, 0))
        End If
        MyBase.OnKeyDown(ke)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Calling OnParentChanged on every resize rebuilds the geometry and brushes, and also
        ' raises ParentChanged to its subscribers.
        Me.Bounds = New Rectangle(Left, Top, Width, Height)
        Me.OnParentChanged(e)
        Me.Invalidate()
        MyBase.OnResize(e)
    End Sub

    Protected Overrides Function ProcessMnemonic(ByVal charCode As System.Char) As Boolean
        ' IsMnemonic matches charCode against the character after an ampersand in Text.
        If (IsMnemonic(charCode, Me.Text)) Then
            PerformClick()
            Return True
        End If
        Return MyBase.ProcessMnemonic(charCode)

    End Function

    Protected Overrides Function ProcessKeyMessage(ByRef m As System.Windows.Forms.Message) As Boolean
        ' Stores the key code of the last key message, then raises the key events as usual.
        Me.PreProcessKey = m.WParam.ToInt32
        Return MyBase.ProcessKeyMessage(m)
    End Function

    Private Sub DefineBrushesPens()
        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height

        Dim ci As New ColorInterface()
        ' The brushes and pens of the last size are released before they are replaced.
        ReleaseBrushesPens()

        ' Each rectangle passed to ColorInterface matches the area that brush or pen paints in
        ' OnPaint, e.g. WC2 and WC5 start at (2,2) and are w-5 by h-7.
        WC1 = ci.Brush00(New System.Drawing.Rectangle(0, 0, w, h))
        WC3 = ci.Brush02(New System.Drawing.Rectangle(2, 3, w - 4, h - 7))
        WC4 = ci.Brush03(New System.Drawing.Rectangle(2, 3, w - 4, h - 7))

        BB1 = ci.Brush04()

        p6 = ci.Pen06()
        p7 = ci.Pen07()
        p8 = ci.Pen08()
        p9 = ci.Pen09()
        p10 = ci.Pen10()
        p11 = ci.Pen11()
        p12 = ci.Pen12()
        p13 = ci.Pen13()
        p14 = ci.Pen14()
        p15 = ci.Pen15()
        p16 = ci.Pen16()

        BB4 = ci._Brush01()
        BB5 = ci._Brush02()

        p23 = ci._Pen01()
        p24 = ci._Pen02()

        WC2 = ci.Brush01(New System.Drawing.Rectangle(2, 2, w - 5, h - 7))
        WC5 = ci.Brush05(New System.Drawing.Rectangle(2, 2, w - 5, h - 7))

        p1 = ci.Pen01()
        p2 = ci.Pen02()
        p3 = ci.Pen03()

        p4 = ci.Pen04(New Rectangle(w - 3, 4, 1, h - 5))
        p5 = ci.Pen05(New Rectangle(w - 2, 4, 1, h - 5))

        p17 = ci.Pen17(New Rectangle(2, 3, w - 4, h - 7))
        p18 = ci.Pen18(New Rectangle(3, 3, w - 4, h - 7))
        p19 = ci.Pen19()
        p20 = ci.Pen20()
        p21 = ci.Pen21()
        p22 = ci.Pen22()

    End Sub

    Private Sub ReleaseBrushesPens()
        ' Fields still Nothing are skipped, so the first call, before anything is created, does
        ' nothing.
        For Each old As IDisposable In New IDisposable() {WC1, WC2, WC3, WC4, WC5, BB1, BB4, BB5, _
                p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15, p16, p17, p18, p19, p20, p21, p22, p23, p24}
            If old IsNot Nothing Then old.Dispose()
        Next
    End Sub

#Region "DialogResult, NotifyDefault and PerformClick methods implementation for IButtonControl interface (how class XPButton can replace buttons on forms)"

    Public Property DialogResult() As System.Windows.Forms.DialogResult Implements System.Windows.Forms.IButtonControl.DialogResult
        Get
            Return DR
        End Get
        Set(ByVal Value As System.Windows.Forms.DialogResult)
            DR = Value
        End Set
    End Property

    ''' <summary>
    ''' Called with True when the button becomes a form's default button and False when it stops;
    ''' the repaint shows or hides the default highlight.
    ''' </summary>
    Public Sub NotifyDefault(ByVal value As Boolean) Implements System.Windows.Forms.IButtonControl.NotifyDefault
        IsDefault = value
        Me.Invalidate()
    End Sub

    Public Sub PerformClick() Implements System.Windows.Forms.IButtonControl.PerformClick
        ' CanSelect is False for a disabled or hidden control, so PerformClick then raises no
        ' Click.
        If CanSelect Then
            OnClick(EventArgs.Empty)
        End If
    End Sub
#End Region

#Region "Registry Structure"
    Private Structure ButtonSettings
        Dim Path As String
        Dim BackColor As Color
        Dim ForeColor As Color
        Dim Enabled As Boolean
        Dim Width As Integer
        Dim Height As Integer
        Dim Visible As Boolean
        ''' <summary>
        ''' Only Path is set; the other fields keep their defaults until the caller assigns them.
        ''' </summary>
        Sub New(ByVal String1 As String)
            Me.Path = String1
        End Sub
    End Structure
    Private Structure DateSettings
        Dim Days As Integer
        Dim BackColor As Color
        Dim ForeColor As Color
        Dim Enabled As Boolean
        Dim Width As Integer
        Dim Height As Integer
        Dim Visible As Boolean
        Sub New(ByVal String1 As Integer)
            Me.Days = String1
        End Sub
    End Structure
    Private Structure KeySettings
        Dim Key As RegistryKey
        Dim BackColor As Color
        Dim ForeColor As Color
        Dim Enabled As Boolean
        Dim Width As Integer
        Dim Height As Integer
        Dim Visible As Boolean
    End Structure

    Public Structure Pilot
        Dim Length As DataGridCell
        Dim BackColor As Color
        Dim ForeColor As Color
        Dim Enabled As Boolean
        Dim Width As Integer
        Dim Height As Integer
        Dim Visible As Boolean

    End Structure
#End Region

End Class
