Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' Renders one ruling entry: the bold card name, the stat line, then the ruling text with dash-led
''' lines shown as bullets. It holds three fonts, so the caller must dispose it after use.
''' </summary>
Public Class CRulingsDocumentCardSection
    Implements IDisposable

    ' CLASS CONSTANTS
    Private Const FONTSIZE_11POINT As Single = 11.0F       ' Font size for the card name
    Private Const FONTSIZE_8POINT As Single = 8.0F         ' 8 point font for the stats and the text

    ' MEMBER VARIABLES
    Private m_disposed As Boolean = False       ' Indicates if the object has been disposed yet
    Private m_item As CRulingsPrintItem         ' The item being printed
    Private m_fontName As Font                  ' Renderer for the card name
    Private m_fontStats As Font                 ' Renderer for the card stats
    Private m_fontText As Font                  ' Renderer for the text

    ' STATIC VARIABLES
    Private Shared s_objName As String = GetType(CRulingsDocumentCardSection).ToString()


#Region " Public Interface "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="item">The item to display</param>
    Public Sub New(ByVal item As CRulingsPrintItem)
        m_item = item
        m_fontName = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_11POINT, FontStyle.Bold)
        m_fontStats = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_8POINT, FontStyle.Regular)
        m_fontText = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_8POINT, FontStyle.Regular)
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

        ' Calculate the height of the name, the stats and the text
        Dim gfx As Graphics = args.Graphics
        ' The gaps of 1 and 4 here must match the gaps Render adds after the name and after the
        ' stats. Otherwise the page-fit check drifts from what is actually drawn.
        height += gfx.MeasureString(m_item.Name, m_fontName, width).Height
        height += 1
        height += gfx.MeasureString(m_item.Stats, m_fontStats, width).Height
        height += 4
        height += gfx.MeasureString(m_item.Text.Replace(ControlChars.CrLf & "- ", ControlChars.CrLf & CGlobals.BulletChar & " "), m_fontText, width).Height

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

        Dim text As String
        Dim y As Single = startY                ' The running Y position
        Dim x As Integer = args.MarginBounds.Left
        Dim width As Integer = args.MarginBounds.Width
        Dim rect As RectangleF
        Dim gfx As Graphics = args.Graphics
        Dim height As Single

        ' Draw the name
        height = gfx.MeasureString(m_item.Name, m_fontName, width).Height
        ' Only the name is offset one unit right and drawn with GenericTypographic. The stats and
        ' text use the default format at the margin.
        rect = New RectangleF(x + 1, y, width, height)
        gfx.DrawString(m_item.Name, m_fontName, Brushes.Black, rect, StringFormat.GenericTypographic)
        y += (height + 1)

        ' Draw the stats
        height = gfx.MeasureString(m_item.Stats, m_fontStats, width).Height
        rect = New RectangleF(x, y, width, height)
        gfx.DrawString(m_item.Stats, m_fontStats, Brushes.Black, rect)
        y += (height + 4)

        ' Draw the text, with dashed lines turned into bullets
        text = m_item.Text.Replace(ControlChars.CrLf & "- ", ControlChars.CrLf & CGlobals.BulletChar & " ")
        height = gfx.MeasureString(text, m_fontText, width).Height
        rect = New RectangleF(x, y, width, height)
        gfx.DrawString(text, m_fontText, Brushes.Black, rect)
        y += height

        ' Returns the height used, not the final Y position.
        Return y - startY
    End Function ' Render

#End Region


#Region " IDisposable Interface "

    ''' <summary>
    ''' Destructor.  Disposes of the resources used.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        If Not IsNothing(m_fontName) Then m_fontName.Dispose()
        If Not IsNothing(m_fontStats) Then m_fontStats.Dispose()
        If Not IsNothing(m_fontText) Then m_fontText.Dispose()
    End Sub ' Dispose

#End Region

End Class ' CRulingsDocumentCardSection
