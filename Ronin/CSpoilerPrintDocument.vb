''' <summary>
''' Page and card counters carry across OnPrintPage calls, so each page resumes at the next
''' unprinted card.
''' </summary>
Public Class CSpoilerPrintDocument
    Inherits Printing.PrintDocument

#Region "Constructor"
    Public Sub New(ByVal queue As CSpoilerPrintItems)
        m_queue = queue
        m_page = 0
        m_currentCard = 0
    End Sub
#End Region

#Region "Overrides"
    ''' <summary>
    ''' Responsible for doing whatever processing needs to occur before we print: each print starts
    ''' at page one and the first card.
    ''' </summary>
    ''' <param name="args"></param>
    Protected Overrides Sub OnBeginPrint(ByVal args As System.Drawing.Printing.PrintEventArgs)
        MyBase.OnBeginPrint(args)
        m_page = 0
        m_currentCard = 0
    End Sub

    ''' <summary>
    ''' Cleans up after the printing subsystem.
    ''' </summary>
    ''' <param name="args"></param>
    Protected Overrides Sub OnEndPrint(ByVal args As System.Drawing.Printing.PrintEventArgs)
        MyBase.OnEndPrint(args)
    End Sub

    ''' <summary>
    ''' Prepares a page of our document to print.
    ''' </summary>
    ''' <param name="args"></param>
    Protected Overrides Sub OnPrintPage(ByVal args As System.Drawing.Printing.PrintPageEventArgs)
        Dim bFirstItem As Boolean

        ' Initialize our first item (used to extract the code offset and padding of the card body)
        bFirstItem = True

        ' Increment the page counter and continue processing.
        m_page += 1
        MyBase.OnPrintPage(args)

        Dim top As Single = args.MarginBounds.Top
        Dim footerHeight As Single = CSpoilerDocumentFooter.CalculateHeight(args)
        ' Space available above the footer, less one padding. Example: a margin bottom of 1000 and
        ' a footer of 40 give 948.
        Dim bottom As Single = args.MarginBounds.Bottom - footerHeight - SECTION_VERT_PADDING

        ' If we are the first page (thus the first section), render the document header.
        If (m_page = 1) Then
            Dim hdr As New CSpoilerDocumentHeaderSection(m_queue)
            ' The header appears only on page one, followed by twice the padding, 24 units.
            top += hdr.Render(args, top) + (2 * SECTION_VERT_PADDING)
            hdr.Dispose()
        End If

        ' Iterate through each of the items in this list.  If we fail to have enough room on the current
        ' page, bail out and go to the next page.
        While (m_currentCard < m_queue.Items.Count)
            ' Render a printing buffer.
            If (bFirstItem = False) Then
                ' A separator goes before every card except the first on a page.
                top += CRulingsDocumentSeparator.DrawSeparator(args, top + 1)
                top += SECTION_VERT_PADDING
            End If

            ' Extract the current item.
            Dim card As CSpoilerPrintItem = CType(m_queue.Items(m_currentCard), CSpoilerPrintItem)
            Dim section As New CSpoilerDocumentCardSection(card)

            ' Calculate the amount of the page our section will occupy.
            Dim sectionHeight As Single = section.CalculateHeight(args)

            ' See if we have enough room in this page to render this section.  Otherwise, punt to
            ' another page, unless it is the first card of a page after the first: it would fit on
            ' no page, so it is drawn, cut at the page's end.
            If ((top + sectionHeight) > bottom) AndAlso Not (bFirstItem AndAlso m_page > 1) Then
                section.Dispose()

                ' The card that did not fit is not counted, so it starts the next page.
                args.HasMorePages = True
                ' As the first card on the page, no separator was drawn for it, so nothing needs
                ' erasing.
                If (bFirstItem) Then Exit While

                ' Undo the separator, its 1-unit offset and the padding added for this card, then
                ' paint over the separator with white.
                top -= SECTION_VERT_PADDING
                top -= CRulingsDocumentSeparator.Height
                top -= 1
                args.Graphics.FillRectangle(Brushes.White, New RectangleF(args.MarginBounds.Left, top, args.MarginBounds.Width, args.MarginBounds.Bottom))
                Exit While
            End If

            ' Render our current item.
            top += section.Render(args, top) + SECTION_VERT_PADDING
            section.Dispose()

            ' Reset our first item marker.
            bFirstItem = False

            ' Increment our card handler.
            m_currentCard = m_currentCard + 1
        End While

        ' Draw the overall document footer.
        CSpoilerDocumentFooter.DrawFooter(args, args.MarginBounds.Bottom - footerHeight, m_page)
    End Sub
#End Region

#Region "Constants"
    ''' <summary>
    ''' Vertical gap, in page units, between sections and around separators.
    ''' </summary>
    Private Const SECTION_VERT_PADDING As Integer = 12
#End Region

#Region "Private Members"
    Private m_queue As CSpoilerPrintItems   ' This is our print queue and associated data.
    Private m_page As Integer               ' This is our current page.
    Private m_currentCard As Integer        ' Card handler.
#End Region
End Class
