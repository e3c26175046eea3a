' Holds state shared across the process: the options, favorites and rulings objects, which are
' assigned elsewhere, and a bullet character and print font chosen once. It also offers helpers to
' trim the process working set, open a target with the desktop handler and show a standard error
' box. The shared constructor runs before any shared member is first used, so BulletChar and
' PrintFont are already set when they are read.
Imports System.Windows.Forms
Imports System.Text

Public Class CGlobals
  Private Class Win32
    Public Declare Function SetProcessWorkingSetSize Lib "kernel32" (ByVal hProcess As IntPtr, ByVal dwMin As Int32, ByVal dwMax As Int32) As Int32
  End Class
  Private Const FONTNAME_TREBUCHET As String = "Trebuchet MS"
  Private Const FONTNAME_TAHOMA As String = "Tahoma"
  Private Const FONTSIZE_DEFAULT As Single = 10.0F
  Private Const EASTERN_BULLET_CHAR As Char = "-"c
  Private Const WESTERN_BULLET_CHAR As Integer = 149
  Public Shared Options As COptions
  Public Shared Favorites As brinonex.datafile.favorites.yugioh.CFavorites
  Public Shared Rulings As brinonex.datafile.rulings.yugioh.CRulings
  Private Shared s_printFont As Font
  Private Shared s_bullet As Char
  ''' <summary>
  ''' German, English, Spanish, French, Italian and Portuguese cultures get the western bullet, and
  ''' every other culture gets a dash. For the font, Trebuchet MS is tried first, then Tahoma, then
  ''' the generic sans-serif family. If both named fonts fail, the bullet is forced to the dash
  ''' whatever the culture.
  ''' </summary>
  Shared Sub New()
    Select Case System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName.ToLower()
      Case "de"
        s_bullet = Chr(WESTERN_BULLET_CHAR)
      Case "en"
        s_bullet = Chr(WESTERN_BULLET_CHAR)
      Case "es"
        s_bullet = Chr(WESTERN_BULLET_CHAR)
      Case "fr"
        s_bullet = Chr(WESTERN_BULLET_CHAR)
      Case "it"
        s_bullet = Chr(WESTERN_BULLET_CHAR)
      Case "pt"
        s_bullet = Chr(WESTERN_BULLET_CHAR)
      Case Else
        s_bullet = EASTERN_BULLET_CHAR
    End Select
    Try
      s_printFont = New Font(FONTNAME_TREBUCHET, FONTSIZE_DEFAULT)
    Catch
      Try
        s_printFont = New Font(FONTNAME_TAHOMA, FONTSIZE_DEFAULT)
      Catch
        s_bullet = EASTERN_BULLET_CHAR
        s_printFont = New Font(FontFamily.GenericSansSerif, FONTSIZE_DEFAULT)
      End Try
    End Try
  End Sub
  Public Shared Sub CompactWorkingSet()
    ' Passing -1 for both the minimum and the maximum asks Windows to trim the working set of the
    ' current process. This calls kernel32, so it only works on Windows.
    Win32.SetProcessWorkingSetSize(Diagnostics.Process.GetCurrentProcess.Handle, -1, -1)
  End Sub
  ''' <summary>
  ''' Opens an address with the desktop's handler. Mono on Linux finds xdg-open for a shell start
  ''' but never runs it, so where that start fails there, xdg-open is started by name.
  ''' </summary>
  Public Shared Sub ShellStart(ByVal info As ProcessStartInfo)
    Dim handler As ProcessStartInfo
    Try
      Process.Start(info)
    Catch ex As System.ComponentModel.Win32Exception
      ' On platforms other than Unix the original exception is rethrown unchanged.
      If Environment.OSVersion.Platform <> PlatformID.Unix Then Throw
      ' The file name is quoted so a path with spaces reaches xdg-open as one argument. Arguments
      ' set on info are not passed along. UseShellExecute is set to False so that xdg-open is run
      ' directly as a program.
      handler = New ProcessStartInfo("xdg-open", ControlChars.Quote & info.FileName & ControlChars.Quote)
      handler.UseShellExecute = False
      Process.Start(handler)
    End Try
  End Sub
  ''' <summary>
  ''' Builds the message text, a blank line, and then "[source]: message" from the exception. ex is
  ''' read without a check, so it must not be null.
  ''' </summary>
  Public Shared Sub StandardError(ByVal parent As IWin32Window, ByVal caption As String, ByVal message As String, ByVal ex As Exception)
    Dim errorMessageBuilder As New StringBuilder()
    errorMessageBuilder.Append(message & ControlChars.NewLine & ControlChars.NewLine)
    errorMessageBuilder.Append("[" & ex.Source & "]: ")
    errorMessageBuilder.Append(ex.Message)
    MessageBox.Show(parent, errorMessageBuilder.ToString(), caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
  End Sub
  Public Shared ReadOnly Property BulletChar() As Char
    Get
      Return s_bullet
    End Get
  End Property
  Public Shared ReadOnly Property PrintFont() As Font
    Get
      Return s_printFont
    End Get
  End Property
End Class
