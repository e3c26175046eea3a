' Draws the footer for the rulings printout: a rule across the margin width, a fixed notice block
' on the left and, right-aligned beside it, a validity stamp and page number. The page layout
' calls CalculateHeight first to reserve that much space above the bottom margin. It then calls
' DrawFooter at that reserved position. Each method builds its own 6-point font from the shared
' print font family and disposes it before returning.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class CRulingsDocumentFooter
    ' constants
    Private Const FONTSIZE_FOOTER As Single = 6
    Private Const FOOTER_LINE_WIDTH As Single = 2
    Private Const FOOTER_TEXT As String = "Information provided by RONIN - Rulings Online Networked Information Node" & vbCrLf & _
                                          "Copyright ©2004-2005 Brinonex Group / ralneRia.  All Rights Reserved.  http://www.eltanor.net" & vbCrLf & vbCrLf & _
                                          "Yu-Gi-Oh! TCG ©1996 KAZUKI TAKAHASHI. Manufactured by KONAMI CORPORATION. All Rights Reserved." & vbCrLf & _
                                          "Information subject to change without notice.  No official endorsements are implied by this content."
    ''' <summary>
    ''' The two breaks after the time line put "Page {2}" on the fifth line, level with the last
    ''' line of the notice when the notice does not wrap.
    ''' </summary>
    Private Const FOOTER_RIGHTTEXT_FORMAT As String = "Valid until {0}" & vbCrLf & _
                                                      "{1} UTC" & vbCrLf & vbCrLf & vbCrLf & _
                                                      "Page {2}"

    ''' <summary>
    ''' The height is the notice block wrapped at margin width plus the rule width. The right-hand
    ''' text is not measured, because its five lines run alongside the notice's lines.
    ''' </summary>
    Public Shared Function CalculateHeight(ByVal args As PrintPageEventArgs) As Single
        Dim y As Single
        Dim f As Font

        f = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_FOOTER, FontStyle.Regular)

        With args.Graphics.MeasureString(FOOTER_TEXT, f, args.MarginBounds.Width)
            y = .Height
        End With
        y += FOOTER_LINE_WIDTH

        f.Dispose()

        Return y
    End Function
    Public Shared Sub DrawFooter(ByVal args As PrintPageEventArgs, ByVal y As Single, ByVal validDate As Date, ByVal page As Integer)
        Dim validUntil As Date
        Dim sf As StringFormat
        Dim strRightText As String
        Dim f As Font

        ' The validity stamp is five days after the job date, converted to UTC before it is
        ' formatted as a date line and a time line.
        validUntil = validDate.AddDays(5).ToUniversalTime

        sf = New StringFormat(StringFormat.GenericDefault)
        sf.Alignment = StringAlignment.Far

        strRightText = String.Format(FOOTER_RIGHTTEXT_FORMAT, validUntil.ToString("dd MMMM yyyy"), validUntil.ToString("HH:mm"), page.ToString)
        f = New Font(CGlobals.PrintFont.FontFamily, FONTSIZE_FOOTER, FontStyle.Regular)

        With args.Graphics
            ' When y = Bottom - CalculateHeight, the rule sits at y, the text starts at y + 2, and
            ' the measured notice ends exactly on the bottom margin.
            .DrawLine(Pens.Black, args.MarginBounds.Left, y, args.MarginBounds.Right, y)
            y += FOOTER_LINE_WIDTH

            .DrawString(FOOTER_TEXT, f, Brushes.Black, args.MarginBounds.Left, y)
            ' Far alignment with a point anchor right-aligns each line against the right margin.
            .DrawString(strRightText, f, Brushes.Black, args.MarginBounds.Right, y, sf)
        End With

        f.Dispose()

        Return
    End Sub
End Class
