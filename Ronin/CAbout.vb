' Implements an About dialog that shows the program's assembly version and a clickable link. On
' load it sets the window icon, writes the version, and replaces the link label's first link with
' one spanning the whole text. Clicking passes that text to CGlobals.ShellStart.
' LoadBackgroundImage reads an embedded PNG from the assembly's resources.
Option Explicit On
Option Strict On

Imports System.Reflection

Partial Public Class CAbout
   Inherits System.Windows.Forms.Form

   Public Sub New()
      MyBase.New()

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call

   End Sub

#Region " Events "

   Private Sub OnBrowse(ByVal sender As Object, ByVal args As LinkLabelLinkClickedEventArgs) Handles m_link.LinkClicked
      Try
         ' Any failure while building or starting the process is swallowed, so a bad link simply
         ' does nothing.
         Dim info As ProcessStartInfo = New ProcessStartInfo(args.Link.LinkData.ToString())
         CGlobals.ShellStart(info)
      Catch
      End Try
   End Sub

   Private Sub OnLoadForm(ByVal sender As Object, ByVal args As EventArgs) Handles MyBase.Load
      Me.Icon = CWindowIcons.Window

      Dim assy As Assembly = GetType(CAbout).Assembly
      m_version.Text = String.Format("Version {0}", assy.GetName().Version.ToString(3))

      ' The replacement link covers the entire label text and carries that text as its LinkData,
      ' which OnBrowse later launches.
      If m_link.Links.Count > 0 Then
         m_link.Links.Remove(m_link.Links(0))
      End If
      m_link.Links.Add(0, m_link.Text.Length, m_link.Text)
   End Sub

#End Region

#Region " Utilities "

   Private Function LoadBackgroundImage() As Image
      Dim assy As Assembly = Me.GetType().Assembly

      ' GetManifestResourceStream returns Nothing when no resource has this namespace-qualified
      ' name, and Image.FromStream then fails.
      Return Image.FromStream(assy.GetManifestResourceStream(BACKGROUND_RESOURCE))
   End Function

#End Region

#Region " Properties "

   Private Const BACKGROUND_RESOURCE As String = "Ronin.dragon_about.png"
#End Region

End Class
