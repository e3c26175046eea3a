' Shows an unhandled exception in a dialog and lets the user send it as an e-mail report. On load
' it writes the app version, the exception's source, message and stack trace, plus one level of
' inner exception, into the text box. It then beeps. Clicking the link sends that same text as the
' mail body.
Imports System.Reflection
Imports System.Text
Imports System.Web

Public Class CUnhandledError

    Private Const ERROR_REPORT_LINK As String = "mailto:errors@support.example?subject=RONIN%20Application%20Error%20Report"

    Private m_ex As Exception

    Public Sub New(ByVal ex As Exception)

        InitializeComponent()

        ' The exception is only read later by the Load handler, so it must be set before the
        ' dialog is shown.
        m_ex = ex

    End Sub

#Region " Control Event Handlers "

    Private Sub OnLoadDialog(ByVal sender As Object, ByVal args As EventArgs) Handles MyBase.Load

        Me.Icon = CWindowIcons.Window

        Dim assembly As Assembly = GetType(CAbout).Assembly()
        ' Gives three version parts, for example 2.1.0, leaving out the revision.
        Dim version As String = assembly.GetName.Version.ToString(3)
        Dim code As New StringBuilder

        code.Append("RONIN Version: " + version + ControlChars.NewLine)
        code.Append(ControlChars.NewLine)

        code.Append("Source: [" + m_ex.Source + "]" + ControlChars.NewLine)
        code.Append("Message: [" + m_ex.Message + "]" + ControlChars.NewLine)

        code.Append(ControlChars.NewLine)

        code.Append("Stack Trace (may not be available):" + ControlChars.NewLine)
        code.Append(ControlChars.NewLine)

        code.Append(m_ex.StackTrace + ControlChars.NewLine)

        ' Only the first inner exception is reported; deeper ones are ignored.
        If Not IsNothing(m_ex.InnerException) Then

            code.Append(ControlChars.NewLine)
            code.Append("INNER EXCEPTION DATA PRESENT" + ControlChars.NewLine + ControlChars.NewLine)
            code.Append("Source: [" + m_ex.InnerException.Source + "]" + ControlChars.NewLine)
            code.Append("Message: [" + m_ex.InnerException.Message + "]" + ControlChars.NewLine)
            code.Append(ControlChars.NewLine)
            code.Append("Stack Trace (may not be available):" + ControlChars.NewLine)
            code.Append(ControlChars.NewLine)
            code.Append(m_ex.InnerException.StackTrace)

        End If

        ' The report link reads this text box, so whatever is shown here is what gets mailed.
        m_error.Text = code.ToString()

        Win32.MessageBeep(&H10)

    End Sub

    Private Sub OnReportError(ByVal sender As Object, ByVal args As EventArgs) _
            Handles m_linkLabel.Click

        Dim sb As New StringBuilder

        sb.Append(ERROR_REPORT_LINK)
        ' The link constant already carries a query with a subject, so the body is added with &
        ' rather than ?.
        sb.Append("&body=")
        ' The full report is percent-encoded (a space as %20, which mail links read, not +) so its
        ' line breaks and brackets survive as the mailto body parameter.
        sb.Append(Uri.EscapeDataString(m_error.Text))
        ' If no mail client opens, the user gets a standard error message instead of a second
        ' unhandled exception.
        Try
            CGlobals.ShellStart(New ProcessStartInfo(sb.ToString))
        Catch ex As Exception
            CGlobals.StandardError(Nothing, "Launch Error", "Unable to start e-mail client", ex)
        End Try

    End Sub

#End Region

#Region " Win32 Declarations "

    Private Class Win32

        Declare Sub MessageBeep Lib "user32" (ByVal type As Integer)

    End Class

#End Region

End Class
