' Lays out a queue of card print items across printed pages. Each card gets its section, then its
' rulings one by one, with a divider between cards and a footer at the bottom of every page. Two
' fields carry state between OnPrintPage calls: a card that did not fit on the last page is
' printed first on the next one, and a card whose rulings ran out of room resumes with a continued
' heading and its remaining rulings. Printing drains the item queue and each item's rulings queue,
' so an instance prints its contents once.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class CRulingsPrintDocument : Inherits PrintDocument
    ''' <summary>
    ''' Gap after each card section or continued heading. The same gap is also kept free above the
    ''' footer.
    ''' </summary>
    Private Const SECTION_VERT_PADDING As Integer = 12
    Private Const SECTION_VERT_PADDING_RULINGS As Integer = 8

    ' private members
    Private m_queue As CRulingsPrintItems
    Private m_page As Integer
    Private m_jobDate As Date
    Private m_onlyRulings As Boolean

    ''' <summary>
    ''' Card whose rulings were cut off at the page end. Only its rulings that were not yet dequeued
    ''' remain to print.
    ''' </summary>
    Private m_spanItem As CRulingsPrintItem
    ''' <summary>
    ''' Card whose whole section did not fit. It starts the next page before anything new is popped
    ''' from the queue.
    ''' </summary>
    Private m_contItem As CRulingsPrintItem

    ' constructors
    Public Sub New(ByVal queue As CRulingsPrintItems, ByVal jobDate As Date, Optional ByVal onlyRulings As Boolean = False)
        m_queue = queue
        m_jobDate = jobDate
        m_page = 0
        m_onlyRulings = onlyRulings
        Return
    End Sub

    ' member functions
    Protected Overrides Sub OnBeginPrint(ByVal args As System.Drawing.Printing.PrintEventArgs)
        MyBase.OnBeginPrint(args)
        Return
    End Sub
    Protected Overrides Sub OnEndPrint(ByVal args As System.Drawing.Printing.PrintEventArgs)
        MyBase.OnEndPrint(args)
        Return
    End Sub
    Protected Overrides Sub OnPrintPage(ByVal args As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics
        Dim y, ySpaceLeft, h, hCard As Single
        Dim item As CRulingsPrintItem
        Dim spans As Boolean = False
        Dim first As Boolean = True

        m_page += 1
        MyBase.OnPrintPage(args)

        g = args.Graphics
        y = args.MarginBounds.Top
        h = CRulingsDocumentFooter.CalculateHeight(args)
        ' Content may run down to this y. The footer is drawn below it at Bottom - h, which leaves
        ' a 12-unit gap.
        ySpaceLeft = args.MarginBounds.Bottom - h - SECTION_VERT_PADDING

        If Not IsNothing(m_spanItem) Then
            With New CRulingsDocumentNameSection(m_spanItem)
                y += SECTION_VERT_PADDING + .Render(args, y)
                .Dispose()
            End With

            y += PrintItemRulings(args, m_spanItem, y, ySpaceLeft, spans)

            ' If the continued rulings still overflow, the page holds only them. m_spanItem stays
            ' set, so the next page continues the same card.
            If spans Then
                CRulingsDocumentFooter.DrawFooter(args, args.MarginBounds.Bottom - h, m_jobDate, m_page)
                args.HasMorePages = True

                Return
            Else
                ' The carried-over rulings all fit, so any next card on this page gets a divider
                ' before it.
                first = False
            End If
        End If

        If Not IsNothing(m_contItem) Then
            item = m_contItem
        Else
            item = m_queue.Pop
        End If
        ' In rulings-only mode, cards with an empty rulings queue are skipped. A Nothing from Pop
        ' means the queue is exhausted.
        If m_onlyRulings Then
            Do Until IsNothing(item)
                If item.RulingsQueue.Count() <> 0 Then Exit Do

                item = m_queue.Pop
            Loop
        End If
        ' Both carry-overs have been used by this point. Clearing them lets the loop record new
        ' ones.
        m_contItem = Nothing
        m_spanItem = Nothing

        Do Until IsNothing(item)
            Dim section As CRulingsDocumentCardSection

            If Not first Then
                ' The divider is drawn one unit below the cursor. The cursor then moves past its
                ' 2-unit height and the 12-unit gap.
                y += CRulingsDocumentSeparator.DrawSeparator(args, y + 1)
                y += SECTION_VERT_PADDING
            End If

            section = New CRulingsDocumentCardSection(item)
            With section
                hCard = .CalculateHeight(args)
                ' A card section that does not fit is deferred whole to the next page rather than
                ' split.
                If y + hCard > ySpaceLeft Then
                    m_contItem = item
                    .Dispose()
                    args.HasMorePages = True

                    ' As the page's first card, nothing was drawn before it, so there is no
                    ' divider to remove.
                    If first Then Exit Do
                    ' Backs the cursor out of the divider. From an original y0 the cursor stood at
                    ' y0 + 14, and these three steps bring it to y0 - 1, just above the divider
                    ' drawn around y0 + 1.
                    y -= SECTION_VERT_PADDING
                    y -= CRulingsDocumentSeparator.Height
                    y -= 1
                    With args
                        ' Paints over the divider and everything below it. This happens before the
                        ' footer is drawn at the end, so the footer is not erased.
                        g.FillRectangle(Brushes.White, _
                                        New RectangleF(.MarginBounds.Left, y, .MarginBounds.Width, .MarginBounds.Bottom))
                    End With

                    Exit Do
                End If

                y += .Render(args, y)
                y += SECTION_VERT_PADDING
                .Dispose()
            End With

            y += PrintItemRulings(args, item, y, ySpaceLeft, spans)
            ' An extra 4-unit gap after a card's rulings, before the next divider.
            y += 4

            If spans Then
                m_spanItem = item
                args.HasMorePages = True

                Exit Do
            End If

            item = m_queue.Pop
            first = False
            If m_onlyRulings Then
                Do Until IsNothing(item)
                    If item.RulingsQueue.Count() <> 0 Then Exit Do

                    item = m_queue.Pop
                Loop
            End If
        Loop

        ' HasMorePages stays False unless a carry-over was recorded, so the page that empties the
        ' queue ends the job.
        CRulingsDocumentFooter.DrawFooter(args, args.MarginBounds.Bottom - h, m_jobDate, m_page)
        Return
    End Sub

    ''' <summary>
    ''' Prints the item's rulings from the front of its queue, starting at y, and dequeues each one
    ''' only after it is drawn. It stops at the first ruling whose height would pass maxY and sets
    ''' span. The return value is the height used including gaps: two 20-unit rulings that both fit
    ''' give 20 + 8 + 20 + 8 = 56.
    ''' </summary>
    Private Function PrintItemRulings(ByVal args As PrintPageEventArgs, ByVal item As CRulingsPrintItem, _
                                      ByVal y As Single, ByVal maxY As Single, ByRef span As Boolean) As Single
        Dim ys, hs As Single

        ys = y
        Do While item.RulingsQueue.Count > 0
            Dim section As CRulingsDocumentRulingSection = New CRulingsDocumentRulingSection(item.RulingsQueue.Peek)

            With section
                hs = .CalculateHeight(args)
                If ys + hs > maxY Then
                    .Dispose()
                    span = True
                    ' The ruling that did not fit stays at the head of the queue for the next
                    ' page.
                    Return ys - y
                Else
                    ys += .Render(args, ys)
                    ys += SECTION_VERT_PADDING_RULINGS
                    .Dispose()
                    item.RulingsQueue.Dequeue()
                End If
            End With
        Loop
        Return ys - y
    End Function
End Class
