' Draws the footer for the spoiler printout: a rule across the margin width, a fixed notice block
' on the left and the page number right-aligned beside it. CalculateHeight tells the layout how
' much space to reserve above the bottom margin, and DrawFooter draws at that position. Each
' method makes and disposes its own 6-point font from the shared print font family.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class CSpoilerDocumentFooter
    ' constants
    Private Const FONTSIZE_FOOTER As Single = 6
    Private Const FOOTER_LINE_WIDTH As Single = 2
    Private Const FOOTER_TEXT As String = "Information provided by RONIN - Rulings Online Networked Information Node" & vbCrLf & _
                                          "Copyright ©2004-2005 Brinonex Group / ralneRia.  All Rights Reserved.  http://www.eltanor.net" & vbCrLf & vbCrLf & _
                                          "Yu-Gi-Oh! TCG ©1996 KAZUKI TAKAHASHI. Manufactured by KONAMI CORPORATION. All Rights Reserved." & vbCrLf & _
                                          "Information subject to change without notice.  No official endorsements are implied by this content."
    ''' <summary>
    ''' Four line breaks push the page number to the fifth line, level with the last line of the
    ''' notice when the notice does not wrap.
    ''' </summary>
    Private Const FOOTER_RIGHTTEXT_FORMAT As String = vbCrLf & vbCrLf & vbCrLf & vbCrLf & _
                                                      "Page {0}"

    Public Shared Function CalculateHeight(ByVal args As PrintPageEventArgs) As Single
        Dim y As Single
        Dim f As Font

        f = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_FOOTER, FontStyle.Regular)

        With args.Graphics.MeasureString(FOOTER_TEXT, f, args.MarginBounds.Width)
            y = .Height
        End With
        ' Only the notice block is measured. The rule adds its 2 units.
        y += FOOTER_LINE_WIDTH

        f.Dispose()

        Return y
    End Function
    Public Shared Sub DrawFooter(ByVal args As PrintPageEventArgs, ByVal y As Single, ByVal page As Integer)
        Dim sf As StringFormat
        Dim strRightText As String
        Dim f As Font

        sf = New StringFormat(StringFormat.GenericDefault)
        sf.Alignment = StringAlignment.Far

        strRightText = String.Format(FOOTER_RIGHTTEXT_FORMAT, page.ToString)
        f = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_FOOTER, FontStyle.Regular)

        With args.Graphics
            ' When y = Bottom - CalculateHeight, the rule lies at y and the text runs from y + 2
            ' down to the bottom margin.
            .DrawLine(Pens.Black, args.MarginBounds.Left, y, args.MarginBounds.Right, y)
            y += FOOTER_LINE_WIDTH

            .DrawString(FOOTER_TEXT, f, Brushes.Black, args.MarginBounds.Left, y)
            ' Far alignment at the right-margin point right-aligns the page number against that
            ' margin.
            .DrawString(strRightText, f, Brushes.Black, args.MarginBounds.Right, y, sf)
        End With

        f.Dispose()

        Return
    End Sub
End Class
