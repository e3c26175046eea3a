Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' One card name in a restriction list, drawn 20 units in from the left margin in 10 point regular.
''' It holds a font, so the caller must dispose it after use.
''' </summary>
Public Class CResListDocumentCardSection
    Implements IDisposable

    ' CONSTANTS
    Private Const FONTSIZE_10POINT As Single = 10.0F        ' 10 point font for card names
    Private Const INDENT_WIDTH As Integer = 20               ' Indent width for card names

    ' MEMBER VARIABLES
    Private m_disposed As Boolean = False			            ' Indicates if the object has been disposed yet
	Private m_text As String				                    ' Name of the card
	Private m_font As Font				                        ' The font renderer

    ' STATIC VARIABLES
    Private Shared s_objName As String = GetType(CResListDocumentCardSection).ToString()


#Region " Public Interface "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="text">The card name to display</param>
    Public Sub New(ByVal text As String)
        m_text = text
        m_font = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_10POINT, FontStyle.Regular)
    End Sub ' New

    ''' <summary>
    ''' Calculates the height of this section (given the current graphics object)
    ''' </summary>
    ''' <param name="args">The PrintPageEventArgs passed by the OnPrintPage() method</param>
    ''' <returns>The height</returns>
    Public Function CalculateHeight(ByVal args As PrintPageEventArgs) As Single
        ' Ensure the object hasn't been disposed
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        ' Get the working width (since they all have the same width)
        Dim width As Integer = args.MarginBounds.Width

        ' Calculate the height of the new thing
        Return args.Graphics.MeasureString(m_text, m_font, width - INDENT_WIDTH).Height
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

        ' Render
        x += INDENT_WIDTH
        width -= INDENT_WIDTH
        ' The text is drawn starting at the indented x, with the same font and width used for
        ' measuring.
        height = gfx.MeasureString(m_text, m_font, width).Height
        rect = New RectangleF(x, y, width, height)
        gfx.DrawString(m_text, m_font, Brushes.Black, rect, StringFormat.GenericTypographic)
        y += height

        ' Returns the height used. The caller adds the padding between cards itself.
        Return y - startY
    End Function ' Render

#End Region


#Region " IDisposable Interface "

    ''' <summary>
    ''' Destructor.  Disposes of the resources used.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        If Not IsNothing(m_font) Then m_font.Dispose()
    End Sub ' Dispose

#End Region

End Class ' CResListDocumentCardSection
