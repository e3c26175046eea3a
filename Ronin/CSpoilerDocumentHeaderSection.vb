' Prints the heading at the top of a spoiler printout: the queue's description as a 14-point bold
' title, with the queue's code and a card count beneath it. Title and subtitle are fixed at
' construction, so later changes to the queue's items do not alter them. Callers measure with
' CalculateHeight, draw with Render, and then call Dispose to release the two fonts the instance
' owns.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class CSpoilerDocumentHeaderSection : Implements IDisposable
    ' constants
    Private Const FONTSIZE_14POINT As Single = 14
    Private Const FONTSIZE_11POINT As Single = 11

    ' private members
    Private m_disposed As Boolean = False

    Private m_queue As CSpoilerPrintItems

    Private m_fontTitle As Font
    Private m_fontSubtitle As Font

    Private m_title As String
    Private m_subtitle As String

    Private Shared s_objName As String
    Shared Sub New()
        s_objName = GetType(CSpoilerDocumentHeaderSection).ToString
        Return
    End Sub
    Public Sub New(ByVal queue As CSpoilerPrintItems)
        m_queue = queue
        m_title = queue.Description
        ' The count is read once, here. A queue of 12 items gives the code followed by " / 12
        ' Cards", and exactly one item gives " / 1 Card". Zero takes the plural.
        m_subtitle = queue.Code & " / " & queue.Items.Count.ToString
        If queue.Items.Count <> 1 Then
            m_subtitle &= " Cards"
        Else
            m_subtitle &= " Card"
        End If
        m_fontTitle = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_14POINT, FontStyle.Bold)
        m_fontSubtitle = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_11POINT, FontStyle.Regular)
        Return
    End Sub

    ''' <summary>
    ''' Adds the title height, a 1-unit gap and the subtitle height, each wrapped to the margin
    ''' width. Render advances by the same amounts, so the two results agree.
    ''' </summary>
    Public Function CalculateHeight(ByVal args As PrintPageEventArgs) As Single
        Dim w As Integer
        Dim sz As SizeF
        Dim y As Single = 0

        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        w = args.MarginBounds.Width
        With args.Graphics
            sz = .MeasureString(m_title, m_fontTitle, w)
            y += sz.Height

            y += 1 ' padding

            sz = .MeasureString(m_subtitle, m_fontSubtitle, w)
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
            With .MeasureString(m_title, m_fontTitle, w)
                h = .Height
            End With
            ' Only the title uses typographic formatting, nudged one unit right of the margin.
            r = New RectangleF(x + 1, y, w, h)
            .DrawString(m_title, m_fontTitle, Brushes.Black, r, StringFormat.GenericTypographic)
            y += h + 1

            With .MeasureString(m_subtitle, m_fontSubtitle, w)
                h = .Height
            End With
            r = New RectangleF(x, y, w, h)
            .DrawString(m_subtitle, m_fontSubtitle, Brushes.Black, r)
            y += h
        End With

        ' Returns the height used rather than the final y, so the caller adds it to its own
        ' cursor.
        Return y - startY
    End Function

    ''' <summary>
    ''' Releases the title and subtitle fonts, which this instance created and owns.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If m_disposed Then Throw New ObjectDisposedException(s_objName)
        If Not IsNothing(m_fontTitle) Then m_fontTitle.Dispose()
        If Not IsNothing(m_fontSubtitle) Then m_fontSubtitle.Dispose()
        Return
    End Sub
End Class
