Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' Draws the series description with " (Cont.)" appended as the heading for checklist pages after
''' the first. It holds a font, so the caller must dispose it once rendering is done.
''' </summary>
Public Class CChecklistDocumentNameSection
    Implements IDisposable

    ' CLASS CONSTANTS
    Private Const FONTSIZE_14POINT As Single = 14.0F       ' 14 point font for the section name
    ''' <summary>
    ''' This suffix is always added to the title because the checklist document uses this section
    ''' only on continuation pages.
    ''' </summary>
    Private Const CONTINUED As String = " (Cont.)"

    ' MEMBER VARIABLES
    Private m_disposed As Boolean = False       ' Indicates if the object has been disposed yet
    Private m_queue As CChecklistPrintItems
    Private m_fontTitle As Font                 ' Renderer for the print job name
    Private m_title As String

    ' STATIC VARIABLES
    Private Shared s_objName As String = GetType(CChecklistDocumentNameSection).ToString()


#Region " Public Interface "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="queue">The print queue being printed</param>
    Public Sub New(ByVal queue As CChecklistPrintItems)
        m_queue = queue
        m_title = queue.Description + CONTINUED
        m_fontTitle = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_14POINT, FontStyle.Bold)
    End Sub ' New

    ''' <summary>
    ''' Calculates the height of this section (given the current graphics object)
    ''' </summary>
    ''' <param name="args">The PrintPageEventArgs passed by the OnPrintPage() method</param>
    ''' <returns>The height</returns>
    Public Function CalculateHeight(ByVal args As PrintPageEventArgs) As Single
        Dim width As Integer
        Dim height As Single = Nothing

        ' Ensure the object hasn't been disposed
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        ' Get the working width (since they all have the same width)
        width = args.MarginBounds.Width

        ' Calculate the height of the name
        height += args.Graphics.MeasureString(m_title, m_fontTitle, width).Height

        ' Return the value
        Return height
    End Function ' CalculateHeight

    ''' <summary>
    ''' Renders the section
    ''' </summary>
    ''' <param name="args">The PrintPageEventArgs passed by the OnPrintPage() method</param>
    ''' <param name="startY">The starting Y location</param>
    ''' <returns>The height that this section takes up, added to the value of startY</returns>
    Public Function Render(ByVal args As PrintPageEventArgs, ByVal startY As Single) As Single
        ' Render measures the height again instead of reusing CalculateHeight. The two agree only
        ' while both use the same title, font and margin width.
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        Dim y As Single = startY                ' The running Y position
        Dim x As Integer = args.MarginBounds.Left
        Dim width As Integer = args.MarginBounds.Width
        Dim rect As RectangleF
        Dim gfx As Graphics = args.Graphics
        Dim height As Single

        ' Draw the name
        height = gfx.MeasureString(m_title, m_fontTitle, width).Height
        ' The title is shifted one unit right and drawn with GenericTypographic, the same way the
        ' other bold headings in these documents are drawn.
        rect = New RectangleF(x + 1, y, width, height)
        gfx.DrawString(m_title, m_fontTitle, Brushes.Black, rect, StringFormat.GenericTypographic)
        y += height

        ' Returns only the height consumed, not the new Y position. The caller adds it to its own
        ' running position.
        Return y - startY
    End Function ' Render

#End Region


#Region " IDisposable Interface "

    ''' <summary>
    ''' Destructor.  Disposes of the resources used.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        If Not IsNothing(m_fontTitle) Then m_fontTitle.Dispose()
    End Sub ' Dispose

#End Region

End Class ' CChecklistDocumentNameSection
