Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' Prints a series checklist. Page one gets the full header and later pages get the "(Cont.)" name
''' heading. Each page then holds as many card sections as fit above the footer.
''' </summary>
Public Class CChecklistPrintDocument
    Inherits PrintDocument

    ' CONSTANTS
    Private Const SECTION_VERT_PADDING As Integer = 12                              ' The amount of vertical whitespace between sections
    Private Const SECTION_VERT_PADDING_CARDS As Integer = 2                         ' The amount of vertical whitespace between cards

    ' MEMBER VARIABLES
    Private m_queue As CChecklistPrintItems                                          ' The print queue
    Private m_page As Integer                                                       ' The current page we're printing
    ''' <summary>
    ''' Index of the next item to print. It persists across OnPrintPage calls so that each page
    ''' resumes where the previous page stopped.
    ''' </summary>
    Private m_currentCard As Integer


#Region " Public Interface "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="queue">The print queue object</param>
    Public Sub New(ByVal queue As CChecklistPrintItems)
        m_queue = queue
        m_page = 0
        m_currentCard = 0
    End Sub ' New

#End Region


#Region " Override Methods "

    ''' <summary>
    ''' Called before the first page is printed; each print starts at page one and the first card
    ''' </summary>
    Protected Overrides Sub OnBeginPrint(ByVal args As PrintEventArgs)
        MyBase.OnBeginPrint(args)
        m_page = 0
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
        ' Every other row is shaded
        Dim alt As Boolean

        m_page += 1

        ' Call the base
        MyBase.OnPrintPage(args)

        ' Variables
        Dim y As Single = args.MarginBounds.Top
        Dim h_footer As Single = CChecklistDocumentFooter.CalculateHeight(args)
        ' Card sections must end above this line, which leaves room for the footer plus one
        ' section gap. Example: a margin bottom of 1000 and a footer of 60 give a limit of 928.
        Dim y_bottom As Single = args.MarginBounds.Bottom - h_footer - SECTION_VERT_PADDING

        ' Header
        If m_page = 1 Then
            Dim s_header As CChecklistDocumentHeaderSection = New CChecklistDocumentHeaderSection(m_queue)
            y += (s_header.Render(args, y) + (SECTION_VERT_PADDING * 2))
            s_header.Dispose()
        Else
            Dim s_name As CChecklistDocumentNameSection = New CChecklistDocumentNameSection(m_queue)
            y += (s_name.Render(args, y) + (SECTION_VERT_PADDING * 2))
            s_name.Dispose()
        End If

        Dim item As CChecklistPrintItem
        Dim s_card As CChecklistDocumentCardSection
        Dim height As Single
        While (m_currentCard < m_queue.Items.Count)
            ' Load the current item, the section, the height
            item = CType(m_queue.Items(m_currentCard), CChecklistPrintItem)
            s_card = New CChecklistDocumentCardSection(item)
            height = s_card.CalculateHeight(args)
            ' Test to see if we can draw the section or not
            If ((y + height) > y_bottom) Then
                args.HasMorePages = True
                s_card.Dispose()
                Exit While
            End If

            ' Draw the section
            y += (s_card.Render(args, y, alt, SECTION_VERT_PADDING_CARDS) + SECTION_VERT_PADDING_CARDS)
            s_card.Dispose()

            ' Increment by 1
            m_currentCard += 1

            ' Toggle the shading
            alt = Not alt
        End While

        ' Always draw the footer
        CChecklistDocumentFooter.DrawFooter(args, args.MarginBounds.Bottom - h_footer, m_page)
    End Sub ' OnPrintPage

#End Region

End Class ' CChecklistPrintDocument
