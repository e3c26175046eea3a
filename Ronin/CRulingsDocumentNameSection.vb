' Prints a bold 11-point heading that marks a card's name as continued. The print document uses it
' at the top of a page when a card's rulings carried over from the previous page. Callers measure
' it with CalculateHeight or draw it with Render, both wrapping at the margin width, and then call
' Dispose to release the font the instance owns.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class CRulingsDocumentNameSection : Implements IDisposable
    ' constants
    Private Const FONTSIZE_11POINT As Single = 11
    Private Const CONTINUED As String = " (Cont.)"

    ' private members
    Private m_disposed As Boolean = False

    Private m_text As String
    Private m_fontName As Font

    Private Shared s_objName As String
    Shared Sub New()
        s_objName = GetType(CRulingsDocumentNameSection).ToString
        Return
    End Sub
    Public Sub New(ByVal item As CRulingsPrintItem)
        ' The suffix is appended unconditionally, so this section only serves as a continuation
        ' heading.
        m_text = item.Name & CONTINUED
        m_fontName = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_11POINT, FontStyle.Bold)
        Return
    End Sub

    Public Function CalculateHeight(ByVal args As PrintPageEventArgs) As Single
        Dim w As Integer
        Dim sz As SizeF

        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        w = args.MarginBounds.Width
        With args.Graphics
            sz = .MeasureString(m_text, m_fontName, w)
        End With
        Return sz.Height
    End Function
    Public Function Render(ByVal args As PrintPageEventArgs, ByVal startY As Single) As Single
        Dim r As RectangleF

        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        Dim y As Single = startY
        Dim x As Integer = args.MarginBounds.Left
        Dim w As Integer = args.MarginBounds.Width
        Dim h As Single

        With args.Graphics
            With .MeasureString(m_text, m_fontName, w)
                h = .Height
            End With
            ' The one-unit nudge right of the margin shifts only where the text is drawn. The
            ' returned height is unaffected.
            r = New RectangleF(x + 1, y, w, h)
            .DrawString(m_text, m_fontName, Brushes.Black, r, StringFormat.GenericTypographic)
            y += h
        End With

        ' Returns the height consumed rather than the new y, so the caller adds it to its own
        ' cursor.
        Return y - startY
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_disposed Then Throw New ObjectDisposedException(s_objName)
        If Not IsNothing(m_fontName) Then m_fontName.Dispose()
        Return
    End Sub
End Class
