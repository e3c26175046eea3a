Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' First-page header of a restriction list: the title "&lt;format&gt; Format Restriction List" in
''' 14 point bold, then an italic effective-date line. It holds two fonts, so the caller must
''' dispose it after use.
''' </summary>
Public Class CResListDocumentHeaderSection
    Implements IDisposable

    ' CLASS CONSTANTS
    Private Const FONTSIZE_14POINT As Single = 14.0F       ' 14 point font for the print job name
    Private Const FONTSIZE_11POINT As Single = 11.0F       ' 11 point font for the print job subtitle

    ' MEMBER VARIABLES
    Private m_disposed As Boolean = False       ' Indicates if the object has been disposed yet
    Private m_queue As CResListPrintItems       ' Print queue
    Private m_fontTitle As Font                 ' Renderer for the print job name
    Private m_fontEffective As Font             ' Renderer for the effective date formatting
    Private m_title As String
    Private m_effective As String

    ' STATIC VARIABLES
    Private Shared s_objName As String = GetType(CResListDocumentHeaderSection).ToString()


#Region " Public Interface "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="queue">The print queue being printed</param>
    Public Sub New(ByVal queue As CResListPrintItems)
        m_queue = queue
        ' If the queue failed to load, Format is Nothing and the title becomes just " Format
        ' Restriction List".
        m_title = queue.Format + " Format Restriction List"
        ' The "dd MMMM yyyy" pattern gives a two-digit day, the full month name in the current
        ' culture, and a four-digit year.
        m_effective = "Effective " + queue.EffectiveDate.ToString("dd MMMM yyyy")
        m_fontTitle = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_14POINT, FontStyle.Bold)
        m_fontEffective = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_11POINT, FontStyle.Italic)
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

        ' Calculate the height of the title and effective string
        height += args.Graphics.MeasureString(m_title, m_fontTitle, width).Height + 1
        height += args.Graphics.MeasureString(m_effective, m_fontEffective, width).Height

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
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        Dim y As Single = startY                ' The running Y position
        Dim x As Integer = args.MarginBounds.Left
        Dim width As Integer = args.MarginBounds.Width
        Dim rect As RectangleF
        Dim gfx As Graphics = args.Graphics
        Dim height As Single

        ' Draw the title
        height = gfx.MeasureString(m_title, m_fontTitle, width).Height
        ' The title is offset one unit right and uses GenericTypographic. The effective line below
        ' uses the default format at the margin.
        rect = New RectangleF(x + 1, y, width, height)
        gfx.DrawString(m_title, m_fontTitle, Brushes.Black, rect, StringFormat.GenericTypographic)
        y += (height + 1)

        ' Draw the effective date string
        height = gfx.MeasureString(m_effective, m_fontEffective, width).Height
        rect = New RectangleF(x, y, width, height)
        gfx.DrawString(m_effective, m_fontEffective, Brushes.Black, rect)
        y += height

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
        If Not IsNothing(m_fontEffective) Then m_fontEffective.Dispose()
    End Sub ' Dispose

#End Region

End Class ' CResListDocumentHeaderSection
