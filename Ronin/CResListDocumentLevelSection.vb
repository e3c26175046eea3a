Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' Draws one level heading, such as "Limited Cards", in 12 point bold across the margin width. It
''' holds a font, so the caller must dispose it after use.
''' </summary>
Public Class CResListDocumentLevelSection
    Implements IDisposable

    ' CLASS CONSTANTS
    Private Const FONTSIZE_12POINT As Single = 12.0F       ' 12 point font for the level name
    Private Const CONTINUED As String = " (Cont.)"

    ' MEMBER VARIABLES
    Private m_disposed As Boolean = False       ' Indicates if the object has been disposed yet
    Private m_text As String                    ' The level name to show
    Private m_font As Font

    ' STATIC VARIABLES
    Private Shared s_objName As String = GetType(CResListDocumentLevelSection).ToString()


#Region " Public Interface "

    Public Sub New(ByVal text As String)
        m_text = text
        m_font = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_12POINT, FontStyle.Bold)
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
        Return args.Graphics.MeasureString(m_text, m_font, width).Height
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

        height = gfx.MeasureString(m_text, m_font, width).Height
        ' The heading is offset one unit right and drawn with GenericTypographic, the same way the
        ' other bold headings are drawn.
        rect = New RectangleF(x + 1, y, width, height)
        gfx.DrawString(m_text, m_font, Brushes.Black, rect, StringFormat.GenericTypographic)
        y += height

        ' Returns the height used, not the final Y position. The caller adds its own padding after
        ' this.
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

End Class ' CResListDocumentLevelSection
