Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' Prints a restriction list. Page one starts with the header, followed by the forbidden, limited
''' and semi-limited sections in that order. Each section is headed by its level name and is
''' continued across pages with " (Cont.)".
''' </summary>
Public Class CResListPrintDocument
    Inherits PrintDocument

    ' CONSTANTS
    Private Const SECTION_VERT_PADDING As Integer = 12                              ' The amount of vertical whitespace between sections
    Private Const SECTION_VERT_PADDING_CARDS As Integer = 4                         ' The amount of vertical whitespace between cards
    Private Const SECTION_FORBIDDEN As String = "Forbidden Cards"                   ' Text for forbidden section name
    Private Const SECTION_LIMITED As String = "Limited Cards"                       ' Text for limited section name
    Private Const SECTION_SEMILIMITED As String = "Semi-Limited Cards"              ' Text for semi-limited section name
    Private Const CONTINUED As String = " (Cont.)"                                  ' Used for continued sections

    ' MEMBER VARIABLES
    Private m_queue As CResListPrintItems                                           ' The print queue
    Private m_page As Integer                                                       ' The current page we're printing
    Private m_span As Boolean = False                                               ' Indicates if the current section is spanning onto another page
    ''' <summary>
    ''' Which of the queue's three lists is being printed. It becomes Nothing once all three are
    ''' done, which ends the loop and leaves HasMorePages False.
    ''' </summary>
    Private m_currentList As ArrayList                                              ' The level we're printing currently
    ''' <summary>
    ''' Index into m_currentList of the next name to print. It is reset to 0 whenever printing moves
    ''' on to the next list.
    ''' </summary>
    Private m_currentCard As Integer                                                ' The current card index within the current level we're printing


#Region " Public Interface "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="queue">The print queue object</param>
    Public Sub New(ByVal queue As CResListPrintItems)
        m_queue = queue
        m_page = 0
        ' Printing always begins with the forbidden list.
        m_currentList = queue.ForbiddenCards
        m_currentCard = 0
    End Sub ' New

#End Region


#Region " Override Methods "

    ''' <summary>
    ''' Called before the first page is printed; each print starts at page one and the forbidden list
    ''' </summary>
    Protected Overrides Sub OnBeginPrint(ByVal args As PrintEventArgs)
        MyBase.OnBeginPrint(args)
        m_page = 0
        m_currentList = m_queue.ForbiddenCards
        m_currentCard = 0
    End Sub ' OnBeginPrint

    ''' <summary>
    ''' Called after the last page is printed
    ''' </summary>
    Protected Overrides Sub OnEndPrint(ByVal args As PrintEventArgs)
        MyBase.OnEndPrint(args)
    End Sub ' OnEndPrint

    ''' <summary>
    ''' Draws a single page for printing
    ''' </summary>
    ''' <remarks>
    ''' DEV NOTES:  
    ''' 1.  This function determines the render order of the pages.  The printing framework will render 
    '''     each page in the order that they are rendered in this function.
    ''' </remarks>
    Protected Overrides Sub OnPrintPage(ByVal args As PrintPageEventArgs)
        ' Ensure that we have something to render
        If IsNothing(m_currentList) Then Exit Sub

        ' Increment page #
        m_page += 1

        ' Call the base
        MyBase.OnPrintPage(args)

        ' Variables
        Dim y As Single = args.MarginBounds.Top
        Dim h_footer As Single = CResListDocumentFooter.CalculateHeight(args)
        Dim y_bottom As Single = args.MarginBounds.Bottom - h_footer - SECTION_VERT_PADDING

        ' Header
        If (m_page = 1) Then
            Dim s_header As CResListDocumentHeaderSection = New CResListDocumentHeaderSection(m_queue)
            y += (s_header.Render(args, y) + (SECTION_VERT_PADDING * 2))
            s_header.Dispose()
        End If

        ' Render as many of the remaining cards as possible that do not exceed the height
        Dim levelname As String = GetLevelName(m_currentList)       ' The name of the level (only fetched once, and only if needed)
        ' A nonzero index means this list was already started on an earlier page. If the previous
        ' page broke just before a new list's heading, the index is already 0, so that heading
        ' prints without the suffix.
        If (m_currentCard > 0) Then levelname += CONTINUED          ' If this is not the first card, append the continued text
        Dim s_level As CResListDocumentLevelSection = New CResListDocumentLevelSection(levelname)
        ' This heading is drawn without a fit check, as the first item below the header or the top
        ' margin.
        y += (s_level.Render(args, y) + SECTION_VERT_PADDING_CARDS)
        s_level.Dispose()

        ' Iterate through the cards printing them out
        Dim name As String
        Dim s_card As CResListDocumentCardSection
        Dim height As Single
        ' The loop ends when a card or heading does not fit, with HasMorePages set, or when the
        ' last list is finished and m_currentList becomes Nothing.
        While (Not IsNothing(m_currentList))
            ' Load the current item, the section, the height
            name = CType(m_currentList(m_currentCard), String)
            s_card = New CResListDocumentCardSection(name)
            height = s_card.CalculateHeight(args)

            ' Test to see if we can draw the section or not
            If ((y + height) > y_bottom) Then
                args.HasMorePages = True
                s_card.Dispose()
                Exit While
            End If

            ' Draw the section
            y += (s_card.Render(args, y) + SECTION_VERT_PADDING_CARDS)
            s_card.Dispose()

            ' Increment by 1 (and reset/increment a tier, if necessary)
            m_currentCard += 1
            If (m_currentCard >= m_currentList.Count) Then
                m_currentCard = 0
                m_currentList = GetNextList(m_currentList)

                If Not IsNothing(m_currentList) Then
                    ' The section gap is added before the fit test, so the gap counts toward
                    ' whether the next heading fits.
                    y += SECTION_VERT_PADDING                           ' Advance into the next section by 1 section whitespace
                    s_level = New CResListDocumentLevelSection(GetLevelName(m_currentList))
                    height = s_level.CalculateHeight(args)              ' Calculate the height and ensure that it can render

                    ' Test to see if we can draw the section or not
                    If ((y + height) > y_bottom) Then
                        args.HasMorePages = True
                        s_level.Dispose()
                        Exit While
                    End If

                    ' Draw the section
                    y += (s_level.Render(args, y) + SECTION_VERT_PADDING_CARDS)
                    s_level.Dispose()
                End If
            End If
        End While

        ' Always draw the footer
        CResListDocumentFooter.DrawFooter(args, args.MarginBounds.Bottom - h_footer, m_page)
    End Sub ' OnPrintPage

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Lists are matched by reference, not by contents, so only the queue's own three lists get a
    ''' name. Any other list gives an empty string.
    ''' </summary>
    Private Function GetLevelName(ByVal list As ArrayList) As String
        If (list Is m_queue.ForbiddenCards) Then
            Return SECTION_FORBIDDEN
        ElseIf (list Is m_queue.LimitedCards) Then
            Return SECTION_LIMITED
        ElseIf (list Is m_queue.SemiLimitedCards) Then
            Return SECTION_SEMILIMITED
        Else
            Return String.Empty
        End If
    End Function ' GetLevelName

    ''' <summary>
    ''' The order is fixed: forbidden, then limited, then semi-limited. After semi-limited, or for
    ''' an unknown list, it returns Nothing, which ends the document.
    ''' </summary>
    Private Function GetNextList(ByVal list As ArrayList) As ArrayList
        If (list Is m_queue.ForbiddenCards) Then
            Return m_queue.LimitedCards
        ElseIf (list Is m_queue.LimitedCards) Then
            Return m_queue.SemiLimitedCards
        Else
            Return Nothing
        End If
    End Function ' GetNextList

#End Region

End Class ' CResListPrintDocument
