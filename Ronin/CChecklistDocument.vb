''' <summary>
''' Lays out a printed card checklist from three pieces: a header with the list's description and a
''' card-count subtitle, one row per card with a checkbox and four text columns, and a footer with
''' fixed notice text and a page number. Each piece measures itself with CalculateHeight against the
''' page's margin width, and draws with Render or DrawFooter from a given y. The drawn height
''' matches the measured one, so a caller can reserve space and then advance down the page. The
''' header and row classes own fonts made in their constructors and must be disposed; after Dispose,
''' each of their methods throws ObjectDisposedException. Row column positions are recomputed from
''' the current page on every Render.
''' </summary>
Public Class CChecklistDocumentHeaderSection
Implements IDisposable

    ''' <summary>
    ''' Point sizes for the bold title and the regular subtitle; both fonts take their family from
    ''' CGlobals.PrintFont.
    ''' </summary>
    Private Const FONTSIZE_14POINT As Single = 14.0!
    Private Const FONTSIZE_11POINT As Single = 11.0!

    ' -- object name (for exceptions) --
    Private Shared s_objName As String

    ' -- dispose flag --
    Private m_disposed As Boolean

    ' -- object relationships --
    Private m_queue As CChecklistPrintItems

    ' -- display text --
    Private m_fontTitle As System.Drawing.Font
    Private m_fontSubtitle As System.Drawing.Font
    ''' <summary>
    ''' Title and subtitle are built once in the constructor, so later changes to the queue's
    ''' Description, Code or item count do not show in the printout.
    ''' </summary>
    Private m_title As String
    Private m_subtitle As String

    ' -- public methods --

    Shared Sub New()
        ' -- initialize object name --
        s_objName = GetType(CChecklistDocumentHeaderSection).ToString
        Return
    End Sub

    Public Sub New(ByVal queue As CChecklistPrintItems)
        ' -- initialize dispose flag --
        m_disposed = False

        ' -- cache reference objects --
        m_queue = queue

        ' -- cache display text --
        m_title = queue.Description
        ' The count is turned into text before the noun is added: Code "X" with 3 items gives "X /
        ' 3 Cards", and with 1 item "X / 1 Card".
        m_subtitle = queue.Code & " / " & CStr(queue.Items.Count)
        ' Only a count of exactly one takes the singular, so an empty queue prints "0 Cards".
        If queue.Items.Count <> 1 Then
            m_subtitle &= " Cards"
        Else
            m_subtitle &= " Card"
        End If

        ' -- initialize fonts --
        m_fontTitle = New System.Drawing.Font( _
         CGlobals.PrintFont.FontFamily, _
         FONTSIZE_14POINT, _
         System.Drawing.FontStyle.Bold _
         )
        ' Both fonts are owned by this object and released in Dispose.
        m_fontSubtitle = New System.Drawing.Font( _
         CGlobals.PrintFont.FontFamily, _
         FONTSIZE_11POINT, _
         System.Drawing.FontStyle.Regular _
         )

        Return
    End Sub

    ''' <summary>
    ''' Adds the title height, a 1-unit gap and the subtitle height, each measured with wrapping at
    ''' the margin width. Render advances by the same sum, so the result can be used to reserve
    ''' space before drawing.
    ''' </summary>
    Public Function CalculateHeight(ByVal args As Printing.PrintPageEventArgs) As Single
        ' -- local variables --
        Dim cx As Integer
        Dim cy As Single

        ' -- initialize --
        cy = 0.0!

        ' -- event variables --
        If m_disposed Then
            Throw New System.ObjectDisposedException(s_objName)
        End If
        ' Limiting the width to the margin makes a long title wrap, and its measured height then
        ' grows by one line per wrapped line.
        cx = args.MarginBounds.Width

        With args.Graphics
            cy += .MeasureString(m_title, m_fontTitle, cx).Height
            ' Must match the 1.0 gap Render adds after the title, or the reserved space and the
            ' drawn height disagree.
            cy += 1
            cy += .MeasureString(m_subtitle, m_fontSubtitle, cx).Height
        End With

        Return cy
    End Function

    ''' <summary>
    ''' Draws the title and then the subtitle from startY at the left margin, and returns the
    ''' vertical space used rather than the new y.
    ''' </summary>
    Public Function Render(ByVal args As Printing.PrintPageEventArgs, ByVal startY As Single) As Single
        ' -- event variables --
        If m_disposed Then
            Throw New System.ObjectDisposedException(s_objName)
        End If

        ' -- local variables --
        Dim x As Integer
        Dim cx As Integer
        Dim y As Single = startY
        Dim cy As Single
        Dim rctHeader As RectangleF

        ' -- initialize --
        x = args.MarginBounds.Left
        cx = args.MarginBounds.Width

        With args.Graphics
            cy = .MeasureString(m_title, m_fontTitle, cx).Height
            ' The title box starts one unit right of the subtitle box and is drawn with
            ' GenericTypographic, while the subtitle uses the default format.
            rctHeader = New RectangleF(x + 1, y, cx, cy)
            .DrawString(m_title, m_fontTitle, Brushes.Black, rctHeader, StringFormat.GenericTypographic)
            y += cy + 1.0!
            cy = .MeasureString(m_subtitle, m_fontSubtitle, cx).Height
            rctHeader = New RectangleF(x, y, cx, cy)
            .DrawString(m_subtitle, m_fontSubtitle, Brushes.Black, rctHeader)
            y += cy
        End With

        ' For example, startY 100 with a 20-unit title and a 15-unit subtitle ends at y 136 and
        ' returns 36.
        Return (y - startY)
    End Function

    ''' <summary>
    ''' A second call throws ObjectDisposedException instead of returning quietly, so each instance
    ''' must be disposed exactly once.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' -- clean up resources --
        If m_disposed Then
            Throw New System.ObjectDisposedException(s_objName)
        End If
        If Not IsNothing(m_fontTitle) Then m_fontTitle.Dispose()
        If Not IsNothing(m_fontSubtitle) Then m_fontSubtitle.Dispose()
        m_disposed = True
    End Sub

End Class

''' <summary>
''' Has no instance state: both shared methods build and dispose their own 6-point font on every
''' call, so nothing has to be released between pages.
''' </summary>
Public Class CChecklistDocumentFooter
    Private Const FONTSIZE_FOOTER As Single = 6.0!
    ''' <summary>
    ''' Used twice: as the gap between the rule line and the footer text in DrawFooter, and as the
    ''' padding CalculateHeight adds.
    ''' </summary>
    Private Const FOOTER_LINE_WIDTH As Single = 2.0!

    ' -- footer text --
    Private Const FOOTER_TEXT As String = _
     "Information provided by RONIN - Rulings Online Networked Information Node" & ControlChars.NewLine & _
     "Copyright ©2004-2005 Sample Publisher / Sample Network.  All Rights Reserved.  http://www.sample.example" & _
     ControlChars.NewLine & ControlChars.NewLine & _
     "Yu-Gi-Oh! TCG ©1996 KAZUKI TAKAHASHI. Manufactured by KONAMI CORPORATION. All Rights Reserved." & _
     ControlChars.NewLine & _
     "Information subject to change without notice.  No official endorsements are implied by this content."
    ''' <summary>
    ''' Four line breaks push "Page n" down to the fifth line on the right. That is level with the
    ''' last line of FOOTER_TEXT, which has five lines counting the blank one.
    ''' </summary>
    Private Const FOOTER_RIGHTTEXT_FORMAT As String = ControlChars.NewLine & _
     ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "Page {0}"

    ''' <summary>
    ''' Measures only FOOTER_TEXT, wrapped at the margin width in the same 6-point font DrawFooter
    ''' uses, and adds the rule gap. The page-number text has the same line count and is not
    ''' measured.
    ''' </summary>
    Public Shared Function CalculateHeight(ByVal args As Printing.PrintPageEventArgs) As Single
        ' -- local variables --
        Dim cy As Single
        Dim cx As Integer
        Dim font As System.Drawing.Font

        ' -- initialize --
        cx = args.MarginBounds.Width
        font = New Font( _
         CGlobals.PrintFont.FontFamily, _
         FONTSIZE_FOOTER, _
         FontStyle.Regular _
         )
        cy = args.Graphics.MeasureString(FOOTER_TEXT, font, cx).Height

        ' -- pad height --
        cy += FOOTER_LINE_WIDTH

        ' -- clean up --
        font.Dispose()

        ' -- return --
        Return cy
    End Function

    ''' <summary>
    ''' y is the top of the footer: a rule is drawn across the margins there, and the notice text
    ''' and the page number both start FOOTER_LINE_WIDTH below it.
    ''' </summary>
    Public Shared Sub DrawFooter( _
     ByVal args As Printing.PrintPageEventArgs, _
     ByVal y As Single, _
     ByVal page As Integer)
        ' -- local variables --
        Dim font As System.Drawing.Font
        Dim sfRightAlign As System.Drawing.StringFormat
        Dim strRightText As String

        ' -- create objects used to render footer --
        sfRightAlign = New StringFormat(StringFormat.GenericDefault)
        ' With Far alignment and a point origin, the string ends at the given x, so passing
        ' MarginBounds.Right lines its right edge up with the margin.
        sfRightAlign.Alignment = StringAlignment.Far
        ' For page 3 this gives four line breaks followed by "Page 3".
        strRightText = String.Format(FOOTER_RIGHTTEXT_FORMAT, page.ToString)
        font = New Font( _
         CGlobals.PrintFont.FontFamily, _
         FONTSIZE_FOOTER, _
         FontStyle.Regular _
         )

        ' -- draw footer --
        args.Graphics.DrawLine(Pens.Black, CSng(args.MarginBounds.Left), y, CSng(args.MarginBounds.Right), y)
        y += FOOTER_LINE_WIDTH
        ' Drawn at a point with no layout box, so the text breaks only at its own line breaks.
        args.Graphics.DrawString( _
         FOOTER_TEXT, _
         font, _
         Brushes.Black, _
         CSng(args.MarginBounds.Left), _
         y _
         )
        args.Graphics.DrawString( _
         strRightText, _
         font, _
         Brushes.Black, _
         CSng(args.MarginBounds.Right), _
         y, _
         sfRightAlign _
         )

        ' -- clean up --
        font.Dispose()
        sfRightAlign.Dispose()

        ' -- return --
        Return
    End Sub

End Class

Public Class CChecklistDocumentCardSection
Implements IDisposable

    ''' <summary>
    ''' Row font size; COLUMN_PADDING is the gap left between the code, name, stats and print
    ''' columns.
    ''' </summary>
    Private Const FONTSIZE_9POINT As Single = 9.0!
    Private Const CHECKBOX_COLUMN_WIDTH As Integer = 25
    Private Const COLUMN_PADDING As Integer = 4

    ' -- reference strings (used to determine minimum column size) --
    Private Const REFSTR_NUMBER As String = "WWW-WD999"
    ''' <summary>
    ''' Widths of the number, stats and print columns come from measuring these strings rather than
    ''' each row's values, so every row on the page gets the same column positions.
    ''' </summary>
    Private Const REFSTR_STATS As String = "NORMAL (99/9999/9999)"
    Private Const REFSTR_PRINT As String = "SECRET RARE"

    ' -- object name (for exceptions) --
    Private Shared s_objName As String

    ' -- dispose flag --
    Private m_disposed As Boolean

    ' -- object relationships --
    Private m_item As CChecklistPrintItem

    ' -- display text --
    Private m_font As System.Drawing.Font

    ' -- column definitions --
    Private m_xCheckCol As Integer
    ''' <summary>
    ''' Left edge and width of each column, in page units; set by InitializeColumns at the start of
    ''' each Render.
    ''' </summary>
    Private m_cxCheckCol As Integer
    Private m_xCodeCol As Integer
    Private m_cxCodeCol As Integer
    Private m_xNameCol As Integer
    Private m_cxNameCol As Integer
    Private m_xStatsCol As Integer
    Private m_cxStatsCol As Integer
    Private m_xPrintCol As Integer
    Private m_cxPrintCol As Integer

    Shared Sub New()
        ' -- initialize object name --
        s_objName = GetType(CChecklistDocumentCardSection).ToString
        Return
    End Sub

    Public Sub New(ByVal item As CChecklistPrintItem)
        ' -- initialize dispose flag --
        m_disposed = False

        ' -- cache reference objects --
        m_item = item

        ' -- initialize display objects --
        m_font = New System.Drawing.Font( _
         CGlobals.PrintFont.FontFamily, _
         FONTSIZE_9POINT, _
         System.Drawing.FontStyle.Regular _
         )

        Return
    End Sub

    ''' <summary>
    ''' Row height is the card name measured with wrapping at the full margin width. Render measures
    ''' it the same way, so both agree on the height for the same Graphics.
    ''' </summary>
    Public Function CalculateHeight(ByVal args As Printing.PrintPageEventArgs) As Single
        ' -- event variables --
        If m_disposed Then
            Throw New System.ObjectDisposedException(s_objName)
        End If

        ' -- local variables --
        Dim cx As Integer
        Dim cy As Single

        ' -- initialize --
        cx = args.MarginBounds.Width

        ' -- compute height --
        With args.Graphics
            cy = .MeasureString(m_item.Name, m_font, cx).Height
        End With

        ' -- return --
        Return cy
    End Function

    ''' <summary>
    ''' alt shades the row's background. padding is the vertical gap the caller leaves between rows,
    ''' and the shading covers half of it above the row.
    ''' </summary>
    Public Function Render( _
     ByVal args As Printing.PrintPageEventArgs, _
     ByVal startY As Single, _
     ByVal alt As Boolean, _
     ByVal padding As Single _
     ) As Single
        ' -- event variables --
        If m_disposed Then
            Throw New System.ObjectDisposedException(s_objName)
        End If

        ' -- local variables --
        Dim x As Integer
        Dim cx As Integer
        Dim y As Single = startY
        Dim cy As Single
        Dim altStart As Single
        Dim rctRow As RectangleF

        ' -- initialize --
        x = args.MarginBounds.Left
        cx = args.MarginBounds.Width

        With args.Graphics
            ' -- initialize row --
            cy = .MeasureString(m_item.Name, m_font, cx).Height
            ' Column layout depends on the page margins and on the row height (the checkbox column
            ' is cy wide), so it is redone for each row before anything is drawn.
            InitializeColumns(args, cy)

            ' -- draw background color (if applicable) --
            If alt Then
                ' With padding 6 the shade starts 3 units above startY and is cy + 3 tall, so it
                ' fills half the gap above and ends at the row's bottom.
                altStart = padding / 2.0!
                Using shade As New SolidBrush(Color.FromArgb(255, 224, 224, 224))
                    args.Graphics.FillRectangle( _
                    shade, _
                    New RectangleF( _
                    args.MarginBounds.Left, _
                    startY - altStart, _
                    args.MarginBounds.Right - args.MarginBounds.Left, _
                    cy + altStart))
                End Using
            End If

            ' -- checkbox --
            .FillRectangle(Brushes.Black, New RectangleF(CSng(m_xCheckCol + 1), startY + 2, (cy - 3), (cy - 4)))
            .FillRectangle(Brushes.DarkGray, New RectangleF(CSng(m_xCheckCol), startY + 1, (cy - 3), (cy - 4)))
            .FillRectangle(Brushes.White, New RectangleF(CSng(m_xCheckCol + 1), startY + 2, (cy - 5), (cy - 6)))

            ' -- draw text --
            rctRow = New RectangleF(CSng(m_xCodeCol), y, CSng(m_cxCodeCol), cy)
            .DrawString(m_item.Number, m_font, Brushes.Black, rctRow, StringFormat.GenericTypographic)
            rctRow = New RectangleF(CSng(m_xNameCol), y, CSng(m_cxNameCol), cy)
            .DrawString(m_item.Name, m_font, Brushes.Black, rctRow, StringFormat.GenericTypographic)
            rctRow = New RectangleF(CSng(m_xStatsCol), y, CSng(m_cxStatsCol), cy)
            .DrawString(m_item.Stats, m_font, Brushes.Black, rctRow, StringFormat.GenericTypographic)
            rctRow = New RectangleF(CSng(m_xPrintCol), y, CSng(m_cxPrintCol), cy)
            .DrawString(m_item.Print, m_font, Brushes.Black, rctRow, StringFormat.GenericTypographic)

            ' -- increment y-coordinate --
            y = y + cy
        End With

        ' Always equals cy, the row height.
        Return (y - startY)
    End Function

    ''' <summary>
    ''' Same rule as the header: a second call throws ObjectDisposedException.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' -- event variables --
        If m_disposed Then
            Throw New System.ObjectDisposedException(s_objName)
        End If

        ' -- clean up objects --
        If Not IsNothing(m_font) Then m_font.Dispose()
        m_disposed = True

        Return
    End Sub

    ''' <summary>
    ''' Lays out the checkbox and code columns from the left margin and the print and stats columns
    ''' from the right margin; the name column gets whatever lies between. With margins 100 to 700,
    ''' cy 14 and widths of 60, 120 and 70 for code, stats and print: the checkbox is at 101 with
    ''' width 14, code at 123, print at 630, stats at 506, and name at 187 with width 315.
    ''' </summary>
    Private Sub InitializeColumns( _
     ByVal printArgs As Printing.PrintPageEventArgs, _
     ByVal cy As Single _
     )
        ' -- local variables --
        Dim cxCodeCol As Integer
        Dim cxStatsCol As Integer
        Dim cxPrintCol As Integer

        ' -- initialize --
        cxCodeCol = CInt(printArgs.Graphics.MeasureString(REFSTR_NUMBER, m_font).Width) + 1
        cxStatsCol = CInt(printArgs.Graphics.MeasureString(REFSTR_STATS, m_font).Width) + 1
        cxPrintCol = CInt(printArgs.Graphics.MeasureString(REFSTR_PRINT, m_font).Width) + 1

        ' -- checkbox column --
        m_xCheckCol = printArgs.MarginBounds.Left + 1
        ' Rounded up so the column is at least as wide as the row is tall.
        m_cxCheckCol = CInt(Math.Ceiling(cy))

        ' -- code column --
        m_xCodeCol = m_xCheckCol + m_cxCheckCol + 8
        m_cxCodeCol = cxCodeCol

        ' -- print column --
        m_cxPrintCol = cxPrintCol
        ' Anchored so the print column ends exactly at the right margin.
        m_xPrintCol = printArgs.MarginBounds.Right - m_cxPrintCol

        ' -- stats column --
        m_cxStatsCol = cxStatsCol
        m_xStatsCol = m_xPrintCol - COLUMN_PADDING - m_cxStatsCol

        ' -- name column --
        m_xNameCol = m_xCodeCol + m_cxCodeCol + COLUMN_PADDING
        ' The name column absorbs all leftover width, so it shrinks as the margins narrow while
        ' the other columns keep their measured sizes.
        m_cxNameCol = m_xStatsCol - COLUMN_PADDING - m_xNameCol

        Return
    End Sub

End Class
