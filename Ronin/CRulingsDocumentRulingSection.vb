' Prints one ruling as a bulleted 8-point paragraph wrapped to the margin width. A caller builds
' one instance per ruling and checks CalculateHeight against the space left on the page. It then
' either calls Render or abandons the section, and disposes it in both cases so the font is
' released.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class CRulingsDocumentRulingSection : Implements IDisposable
    ' constants
    Private Const FONTSIZE_8POINT As Single = 8

    ' private members
    Private m_disposed As Boolean = False

    Private m_text As String
    Private m_fontText As Font

    Private Shared s_objName As String
    Shared Sub New()
        s_objName = GetType(CRulingsDocumentRulingSection).ToString
        Return
    End Sub
    Public Sub New(ByVal ruling As String)
        ' The bullet is added here, so the measured string and the drawn string both include it
        ' and their heights agree.
        m_text = CGlobals.BulletChar & " " & ruling
        m_fontText = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_8POINT, FontStyle.Regular)
        Return
    End Sub

    Public Function CalculateHeight(ByVal args As PrintPageEventArgs) As Single
        Dim w As Integer
        Dim sz As SizeF

        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        w = args.MarginBounds.Width

        With args.Graphics
            sz = .MeasureString(m_text, m_fontText, w)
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
            With .MeasureString(m_text, m_fontText, w)
                h = .Height
            End With
            r = New RectangleF(x, y, w, h)
            ' Drawing into a rectangle of margin width and measured height wraps the text the same
            ' way MeasureString did.
            .DrawString(m_text, m_fontText, Brushes.Black, r)
            y += h
        End With

        Return y - startY
    End Function

    ''' <summary>
    ''' Releases the section's one owned resource, its 8-point font.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If m_disposed Then Throw New ObjectDisposedException(s_objName)
        If Not IsNothing(m_fontText) Then m_fontText.Dispose()
        Return
    End Sub
End Class
