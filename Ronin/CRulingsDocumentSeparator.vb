' Draws a centred dash-dot divider between card sections and reports the fixed vertical space it
' takes. The page layout uses that value both to move past the divider and to back out of it.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class CRulingsDocumentSeparator
    ' constants
    Private Const WIDTH_PERCENTAGE As Single = 0.8
    Private Const SEPARATOR_HEIGHT As Single = 2

    ' private members
    Private Shared m_baseFont As Font
    Private Shared m_height As Integer

    ' member functions
    Public Shared Function DrawSeparator(ByVal args As PrintPageEventArgs, ByVal y As Single) As Single
        Dim w, x As Single
        Dim p As Pen

        w = args.MarginBounds.Width * WIDTH_PERCENTAGE
        ' The line spans 80% of the margin width and is centred. With a width of 650 it is 520
        ' long and starts 65 in from the left margin.
        x = args.MarginBounds.Left + (args.MarginBounds.Width - w) / 2

        p = New Pen(Color.Black, SEPARATOR_HEIGHT)
        p.DashStyle = Drawing2D.DashStyle.DashDot
        p.DashCap = Drawing2D.DashCap.Round

        args.Graphics.DrawLine(p, x, y, x + w, y)

        p.Dispose()

        ' Returns the pen width, the same value that Height exposes so callers can undo the
        ' advance.
        Return SEPARATOR_HEIGHT
    End Function

    ' properties
    Public Shared ReadOnly Property Height() As Single
        Get
            Return SEPARATOR_HEIGHT
        End Get
    End Property
End Class
