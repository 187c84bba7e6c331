Imports System.Drawing.Drawing2D

''' <summary>
''' The brushes and pens of XPButton's look: a light face, a dark blue border, orange edges on
''' hover, blue edges on the default button, and grey when disabled. Those that take a rectangle
''' shade it from top to bottom.
''' </summary>
Friend Class ColorInterface

    ''' <summary>
    ''' Each call builds a new brush whose gradient runs from top at r's upper edge to bottom at its
    ''' lower edge. The LinearGradientBrush constructor throws ArgumentException when r has zero
    ''' width or height, so callers need a non-empty rectangle.
    ''' </summary>
    Private Function Shade(ByVal r As Rectangle, ByVal top As Color, ByVal bottom As Color) As LinearGradientBrush
        Return New LinearGradientBrush(r, top, bottom, LinearGradientMode.Vertical)
    End Function

    'Background, faces and edge strips
    Public Function Brush00(ByVal r As Rectangle) As LinearGradientBrush
        ' The bottom colour here is the same as Pen03's. Filling a shape taller than r repeats the
        ' gradient, because the brush tiles by default.
        Return Shade(r, Color.FromArgb(255, 255, 255), Color.FromArgb(214, 208, 197))
    End Function

    Public Function Brush01(ByVal r As Rectangle) As LinearGradientBrush
        Return Shade(r, Color.FromArgb(255, 255, 255), Color.FromArgb(240, 240, 234))
    End Function

    Public Function Brush02(ByVal r As Rectangle) As LinearGradientBrush
        ' Pen06 and Pen09 draw this gradient's top and bottom colours as solid lines.
        Return Shade(r, Color.FromArgb(206, 231, 255), Color.FromArgb(105, 130, 238))
    End Function

    Public Function Brush03(ByVal r As Rectangle) As LinearGradientBrush
        ' Pen10 and Pen13 likewise match this gradient's two ends.
        Return Shade(r, Color.FromArgb(255, 240, 207), Color.FromArgb(229, 151, 0))
    End Function

    Public Function Brush04() As SolidBrush
        ' Alpha 64 of 255 lets about a quarter of this colour show over what is already drawn. The
        ' RGB is Pen14's border colour.
        Return New SolidBrush(Color.FromArgb(64, 0, 60, 116))
    End Function

    Public Function Brush05(ByVal r As Rectangle) As LinearGradientBrush
        Return Shade(r, Color.FromArgb(229, 228, 221), Color.FromArgb(242, 241, 236))
    End Function

    'Normal bottom and right shading
    Public Function Pen01() As Pen
        ' Every pen and brush here is a new GDI+ object on each call, so the caller disposes it.
        ' None is cached.
        Return New Pen(Color.FromArgb(236, 235, 230))
    End Function

    Public Function Pen02() As Pen
        Return New Pen(Color.FromArgb(226, 223, 214))
    End Function

    Public Function Pen03() As Pen
        Return New Pen(Color.FromArgb(214, 208, 197))
    End Function

    Public Function Pen04(ByVal r As Rectangle) As Pen
        ' A pen built from a gradient brush changes colour across r, here from Pen01's colour to
        ' Pen02's.
        Return New Pen(Shade(r, Color.FromArgb(236, 235, 230), Color.FromArgb(226, 223, 214)))
    End Function

    Public Function Pen05(ByVal r As Rectangle) As Pen
        ' This gradient continues from Pen02's colour to Pen03's, the pair after Pen04's.
        Return New Pen(Shade(r, Color.FromArgb(226, 223, 214), Color.FromArgb(214, 208, 197)))
    End Function

    'Default button edges
    Public Function Pen06() As Pen
        Return New Pen(Color.FromArgb(206, 231, 255))
    End Function

    Public Function Pen07() As Pen
        Return New Pen(Color.FromArgb(188, 212, 246))
    End Function

    Public Function Pen08() As Pen
        Return New Pen(Color.FromArgb(137, 173, 228))
    End Function

    Public Function Pen09() As Pen
        Return New Pen(Color.FromArgb(105, 130, 238))
    End Function

    'Hover edges
    Public Function Pen10() As Pen
        Return New Pen(Color.FromArgb(255, 240, 207))
    End Function

    Public Function Pen11() As Pen
        Return New Pen(Color.FromArgb(253, 216, 137))
    End Function

    Public Function Pen12() As Pen
        Return New Pen(Color.FromArgb(248, 179, 48))
    End Function

    Public Function Pen13() As Pen
        Return New Pen(Color.FromArgb(229, 151, 0))
    End Function

    'Border and corners
    Public Function Pen14() As Pen
        ' This is the opaque form of the colour Brush04 lays at alpha 64.
        Return New Pen(Color.FromArgb(0, 60, 116))
    End Function

    Public Function Pen15() As Pen
        Return New Pen(Color.FromArgb(122, 149, 183))
    End Function

    Public Function Pen16() As Pen
        Return New Pen(Color.FromArgb(199, 211, 226))
    End Function

    'Pressed shading
    Public Function Pen17(ByVal r As Rectangle) As Pen
        ' The gradient starts at Pen19's colour. Pen18 below likewise starts at Pen20's colour and
        ' ends at Pen21's.
        Return New Pen(Shade(r, Color.FromArgb(209, 204, 193), Color.FromArgb(226, 225, 218)))
    End Function

    Public Function Pen18(ByVal r As Rectangle) As Pen
        Return New Pen(Shade(r, Color.FromArgb(220, 216, 207), Color.FromArgb(234, 233, 228)))
    End Function

    Public Function Pen19() As Pen
        Return New Pen(Color.FromArgb(209, 204, 193))
    End Function

    Public Function Pen20() As Pen
        Return New Pen(Color.FromArgb(220, 216, 207))
    End Function

    Public Function Pen21() As Pen
        Return New Pen(Color.FromArgb(234, 233, 228))
    End Function

    Public Function Pen22() As Pen
        Return New Pen(Color.FromArgb(241, 239, 232))
    End Function

    'Disabled
    Public Function _Brush01() As SolidBrush
        ' This is _Pen01's colour at alpha 64, so a fill with it tints what lies beneath rather
        ' than covering it.
        Return New SolidBrush(Color.FromArgb(64, 201, 199, 186))
    End Function

    Public Function _Brush02() As SolidBrush
        Return New SolidBrush(Color.FromArgb(245, 244, 234))
    End Function

    Public Function _Pen01() As Pen
        Return New Pen(Color.FromArgb(201, 199, 186))
    End Function

    Public Function _Pen02() As Pen
        ' No width is passed to any pen, so every line is one pixel wide.
        Return New Pen(Color.FromArgb(216, 214, 203))
    End Function

End Class
