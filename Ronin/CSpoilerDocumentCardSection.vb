' Lays out one card in the spoiler printout as four stacked blocks: a bold numbered name line, a
' stats line, the card text and a passcode line. The owner measures it with CalculateHeight to
' decide whether it fits, draws it with Render, then calls Dispose to release its four fonts. The
' gaps between blocks (1, 4 and 4 units) appear in both methods, so a change to one method needs
' the same change in the other.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class CSpoilerDocumentCardSection : Implements IDisposable
    ' constants
    Private Const FONTSIZE_11POINT As Single = 11
    Private Const FONTSIZE_8POINT As Single = 8

    ' private members
    Private m_disposed As Boolean = False

    Private m_item As CSpoilerPrintItem

    Private m_nameLine As String
    Private m_passcodeLine As String

    Private m_fontName As Font
    Private m_fontStats As Font
    Private m_fontText As Font
    Private m_fontPasscode As Font

    Private Shared s_objName As String
    Shared Sub New()
        s_objName = GetType(CSpoilerDocumentCardSection).ToString
        Return
    End Sub
    Public Sub New(ByVal item As CSpoilerPrintItem)
        m_item = item
        ' The number and name are joined with a Chr(149) separator, the same separator the
        ' passcode line uses.
        m_nameLine = m_item.Number & " " & Chr(149) & " " & m_item.Name
        ' A missing or empty passcode leaves only the print value, with no leading separator.
        If Not IsNothing(m_item.Passcode) AndAlso m_item.Passcode.Length > 0 Then
            m_passcodeLine = m_item.Passcode & " " & Chr(149) & " " & m_item.Print
        Else
            m_passcodeLine = m_item.Print
        End If
        ' The three 8-point fonts are separate instances, and Dispose releases each one.
        m_fontName = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_11POINT, FontStyle.Bold)
        m_fontStats = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_8POINT, FontStyle.Regular)
        m_fontText = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_8POINT, FontStyle.Regular)
        m_fontPasscode = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_8POINT, FontStyle.Regular)
        Return
    End Sub

    ''' <summary>
    ''' Sums the four block heights, each wrapped at margin width, plus the gaps. Blocks of 18, 12,
    ''' 40 and 12 units give 18 + 1 + 12 + 4 + 40 + 4 + 12 = 91.
    ''' </summary>
    Public Function CalculateHeight(ByVal args As PrintPageEventArgs) As Single
        Dim w As Integer
        Dim sz As SizeF
        Dim y As Single = 0

        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        w = args.MarginBounds.Width

        With args.Graphics
            sz = .MeasureString(m_nameLine, m_fontName, w)
            y += sz.Height

            y += 1 ' padding

            sz = .MeasureString(m_item.Stats, m_fontStats, w)
            y += sz.Height

            y += 4 ' padding

            sz = .MeasureString(m_item.Text, m_fontText, w)
            y += sz.Height

            y += 4 ' padding

            sz = .MeasureString(m_passcodeLine, m_fontPasscode, w)
            y += sz.Height
        End With

        Return y
    End Function
    Public Function Render(ByVal args As PrintPageEventArgs, ByVal startY As Single) As Single
        Dim r As RectangleF

        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        Dim y As Single = startY
        Dim x As Integer = args.MarginBounds.Left
        Dim w As Integer = args.MarginBounds.Width
        Dim h As Single

        With args.Graphics
            With .MeasureString(m_nameLine, m_fontName, w)
                h = .Height
            End With
            ' Only the name line uses typographic formatting, drawn one unit in from the margin.
            r = New RectangleF(x + 1, y, w, h)
            .DrawString(m_nameLine, m_fontName, Brushes.Black, r, StringFormat.GenericTypographic)
            y += h + 1

            With .MeasureString(m_item.Stats, m_fontStats, w)
                h = .Height
            End With
            r = New RectangleF(x, y, w, h)
            .DrawString(m_item.Stats, m_fontStats, Brushes.Black, r)
            y += h + 4

            ' A "- " at the start of a line after a line break becomes a bullet and a space. A
            ' dash at the very start of the text has no preceding break, so it stays as is.
            Dim s As String = m_item.Text.Replace(vbCrLf & "- ", vbCrLf & CGlobals.BulletChar & " ")
            With .MeasureString(s, m_fontText, w)
                h = .Height
            End With
            r = New RectangleF(x, y, w, h)
            .DrawString(s, m_fontText, Brushes.Black, r)
            y += h + 4

            With .MeasureString(m_passcodeLine, m_fontPasscode, w)
                h = .Height
            End With
            r = New RectangleF(x, y, w, h)
            .DrawString(m_passcodeLine, m_fontPasscode, Brushes.Black, r)
            y += h
        End With

        ' Returns the height drawn, so the caller advances its own cursor by that amount.
        Return y - startY
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_disposed Then Throw New ObjectDisposedException(s_objName)
        If Not IsNothing(m_fontName) Then m_fontName.Dispose()
        If Not IsNothing(m_fontStats) Then m_fontStats.Dispose()
        If Not IsNothing(m_fontText) Then m_fontText.Dispose()
        If Not IsNothing(m_fontPasscode) Then m_fontPasscode.Dispose()
        Return
    End Sub
End Class
