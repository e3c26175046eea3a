Imports System.Drawing
Imports System.Drawing.Printing

Public Class CResListDocumentFooter
    ' CLASS CONSTANTS
    Private Const FONTSIZE_FOOTER As Single = 6.0F                  ' 6 point font for footers
    Private Const FOOTER_LINE_WIDTH As Single = 2.0F                ' Size in pixels of the footer line above the footer
    Private Const FOOTER_TEXT As String = "Information provided by RONIN - Rulings Online Networked Information Node" + ControlChars.CrLf + _
        "Copyright ©2004-2005 Brinonex Group / ralneRia.  All Rights Reserved.  http://www.rulings.example" + ControlChars.CrLf + ControlChars.CrLf + _
        "Yu-Gi-Oh! TCG ©1996 KAZUKI TAKAHASHI. Manufactured by KONAMI CORPORATION. All Rights Reserved." + ControlChars.CrLf + _
        "Information subject to change without notice.  No official endorsements are implied by this content."
    ''' <summary>
    ''' The four leading line breaks push "Page N" down to the fifth line, which is the last line of
    ''' FOOTER_TEXT, so the page number sits level with it.
    ''' </summary>
    Private Const FOOTER_RIGHTTEXT_FORMAT As String = ControlChars.CrLf + ControlChars.CrLf + ControlChars.CrLf + ControlChars.CrLf + "Page {0}"

    ' MEMBER VARIABLES


#Region " Public Interface "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        MyBase.new()
    End Sub ' New

    ''' <summary>
    ''' Calculates the height of the footer
    ''' </summary>
    ''' <param name="args">The arguments for the print engine</param>
    ''' <returns>Single value for height</returns>
    Public Shared Function CalculateHeight(ByVal args As PrintPageEventArgs) As Single
        Dim height As Single

        ' Load the font
        Dim fontFooter As Font = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_FOOTER, FontStyle.Regular)

        ' Calculate the height of the footer text and the line above it
        height = args.Graphics.MeasureString(FOOTER_TEXT, fontFooter, args.MarginBounds.Width).Height
        ' The separator's thickness is included in the height because DrawFooter moves the text
        ' down by the same amount.
        height += FOOTER_LINE_WIDTH

        ' Cleanup and return
        fontFooter.Dispose()
        Return height
    End Function ' CalculateHeight

    ''' <summary>
    ''' Renders the footer.  The formatting of this method will draw at the top of the bounding 
    ''' rectangle and ignore the height value of the rectangle
    ''' </summary>
    ''' <param name="args">The arguments for the print engine</param>
    ''' <param name="y">The Y location to draw (top of the footer)</param>
    ''' <param name="page">The page number</param>
    Public Shared Sub DrawFooter(ByVal args As PrintPageEventArgs, ByVal y As Single, ByVal page As Integer)
        ' A copy of GenericDefault, so setting Alignment here does not change the format seen by
        ' other callers (under Mono GenericDefault is one shared object).
        Dim formatFooter As StringFormat = New StringFormat(StringFormat.GenericDefault)
        formatFooter.Alignment = StringAlignment.Far                                                    ' Set formatting
        Dim strText As String = String.Format(FOOTER_RIGHTTEXT_FORMAT, page.ToString())    ' Page number text

        ' Load the font
        Dim fontFooter As Font = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_FOOTER, FontStyle.Regular)

        ' Draw the line and footer text
        args.Graphics.DrawLine(Pens.Black, args.MarginBounds.Left, y, args.MarginBounds.Right, y)      ' Draws the line
        y += FOOTER_LINE_WIDTH                                                                             ' Increment
        args.Graphics.DrawString(FOOTER_TEXT, fontFooter, Brushes.Black, args.MarginBounds.Left, y)     ' Draw the copyright
        ' With Far alignment, the point's X is the right edge, so the page number ends at the
        ' right margin.
        args.Graphics.DrawString(strText, fontFooter, Brushes.Black, args.MarginBounds.Right, y, formatFooter)      ' Draw the page subtitle

        ' Cleanup
        fontFooter.Dispose()
        formatFooter.Dispose()
    End Sub ' DrawFooter

#End Region

End Class ' CResListDocumentFooter
