Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Web
Imports System.Windows.Forms
Imports Xunit
Imports Ronin

''' <summary>
''' Help links, About, Tools > Options, the tray icon, exit and the error dialog, used from the
''' program's menus. Addresses reach the URL handler stand-in (stubs/urlhandler) on PATH.
''' </summary>
Public Class DesktopTests
    Implements IDisposable

    ' the step of the exit test that a process of its own runs
    Private Const EXIT_STEP As String = "RONIN_TEST_EXIT_STEP"

    Private ReadOnly m_log As String = Path.GetTempFileName()
    Private ReadOnly m_path As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly m_version As String = GetType(CAbout).Assembly.GetName().Version.ToString(3)

    Public Sub New()
        Environment.SetEnvironmentVariable("URL_HANDLER_LOG", m_log)
        Environment.SetEnvironmentVariable("PATH", AppDomain.CurrentDomain.BaseDirectory & ":" & m_path)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PATH", m_path)
        File.Delete(m_log)
    End Sub

    ''' <summary>
    ''' The addresses the handler was given, once it has written count of them.
    ''' </summary>
    Private Function Launched(ByVal count As Integer) As String()
        Dim deadline As Date = Date.Now.AddSeconds(10)
        While File.ReadAllLines(m_log).Length < count AndAlso Date.Now < deadline
            Threading.Thread.Sleep(50)
        End While
        Return File.ReadAllLines(m_log)
    End Function

    <Fact>
    Public Sub HelpMenuAndAbout_OpenTheirAddresses()
        Dim about As String = Nothing
        RunMain(True, Sub(form)
                          Part(Of MenuItem)(form, "m_helpHelp").PerformClick()
                          Part(Of MenuItem)(form, "m_helpContact").PerformClick()
                          Part(Of MenuItem)(form, "m_helpAbout").PerformClick()
                      End Sub,
                Sub(dialog)
                    Dim link As LinkLabel = Part(Of LinkLabel)(dialog, "m_link")
                    about = Part(Of Label)(dialog, "m_version").Text
                    Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
                    dialog.Close()
                End Sub)

        Assert.Equal("Version " & m_version, about)
        Assert.Equal(New String() {"http://www.help.example", "mailto:support@mail.example?body=[RONIN%20Version%20" & m_version & "]", "http://www.zalreno.net"}, Launched(3))
    End Sub

    ''' <summary>
    ''' Without its registry the program shows the error; the report link mails the whole report.
    ''' </summary>
    <Fact>
    Public Sub StartUpFailure_ShowsTheErrorAndMailsItsReport()
        Dim report As String = Nothing
        File.Move(CDataFileManager.MasterFileName, m_log & ".edb")
        Try
            RunMain(True, Sub(form) Throw New Xunit.Sdk.XunitException("the main window opened"),
                    Sub(dialog)
                        report = Part(Of TextBox)(dialog, "m_error").Text
                        Raise(Part(Of LinkLabel)(dialog, "m_linkLabel"), "OnClick", EventArgs.Empty)
                        dialog.Close()
                    End Sub)
        Finally
            File.Move(m_log & ".edb", CDataFileManager.MasterFileName)
        End Try

        Assert.StartsWith("RONIN Version: " & m_version, report)
        Assert.Contains("Message: [The Card Registry data file is missing]", report)
        Assert.Equal(New String() {"mailto:errors@support.example?subject=RONIN%20Application%20Error%20Report&body=" & Uri.EscapeDataString(report)}, Launched(1))
    End Sub

    ''' <summary>
    ''' The Internet page's manual proxy is kept, and the next start reaches the web service
    ''' through it (with no http_proxy to follow).
    ''' </summary>
    <Fact>
    Public Sub Options_ManualProxy_IsSavedAndUsed()
        Dim boxes As New List(Of String)
        Dim putBack As Action = SavedOptions()
        Dim proxy As CProxyOptions
        Using service As New CStandIn()
            Try
                RunMain(True, Sub(form) Part(Of MenuItem)(form, "m_toolsOptions").PerformClick(),
                        Sub(dialog)
                            Part(Of RadioButton)(dialog, "m_proxyModeManual").Checked = True
                            Part(Of CheckBox)(dialog, "m_proxyAuthRequired").Checked = True
                            For Each entry As String() In {({"m_proxyHost", "127.0.0.1"}), ({"m_proxyPort", service.Proxy.Address.Port.ToString()}),
                                                           ({"m_proxyUser", "reader"}), ({"m_proxyPassword", "secret"})}
                                Dim box As TextBox = Part(Of TextBox)(dialog, entry(0))
                                box.Text = entry(1)
                                Raise(box, "OnValidating", New CancelEventArgs())
                            Next
                            Part(Of Button)(dialog, "m_close").PerformClick()
                        End Sub, keep:=True)
                proxy = New COptions().Proxy
                Assert.Equal(CProxyOptions.ProxyMode.Manual, proxy.Mode)
                Dim used As Net.WebProxy = CType(proxy.CreateWebProxy(), Net.WebProxy)
                Assert.Equal(service.Proxy.Address, used.Address)
                Assert.Equal("reader:secret", CType(used.Credentials, Net.NetworkCredential).UserName & ":" & CType(used.Credentials, Net.NetworkCredential).Password)

                RunMain(False, Sub(form) Assert.False(CGlobals.Options.Startup.OfflineMode),
                        Sub(box)
                            boxes.Add(box.Text)
                            box.Close()
                        End Sub)
                Assert.Empty(boxes)
            Finally
                putBack()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Starts a program of the user's desktop (window manager, tray host) on the display.
    ''' </summary>
    Private Function StartDesktop(ByVal name As String) As Process
        Dim info As New ProcessStartInfo(name)
        info.UseShellExecute = False
        StartDesktop = Process.Start(info)
        Threading.Thread.Sleep(3000)
    End Function

    ''' <summary>
    ''' Minimising needs a window manager (openbox); Mono reports a minimise that the program asks
    ''' for itself with no Resize, so the test raises the one a user's minimise brings.
    ''' </summary>
    <Fact>
    Public Sub Tray_HidesWhenMinimizedAndOpens()
        Using manager As Process = StartDesktop("openbox")
            Try
                RunMain(True, Sub(form)
                                  Dim hide As MenuItem = Part(Of MenuItem)(form, "m_contextHideMin")
                                  hide.PerformClick()
                                  Try
                                      form.WindowState = FormWindowState.Minimized
                                      PumpUntil(Function() form.WindowState = FormWindowState.Minimized, 5)
                                      Raise(form, "OnResize", EventArgs.Empty)
                                      Assert.False(form.Visible)
                                      ' as a user reaches the tray icon, after the window manager has hidden it
                                      PumpUntil(Function() False, 1)
                                      Part(Of MenuItem)(form, "m_contextOpen").PerformClick()
                                      PumpUntil(Function() form.WindowState = FormWindowState.Normal, 5)
                                      Assert.True(form.Visible)
                                      Assert.Equal(FormWindowState.Normal, form.WindowState)
                                  Finally
                                      hide.PerformClick()
                                  End Try
                              End Sub)
            Finally
                manager.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' File > Exit on a desktop with a window manager and a tray host, in a process of its own:
    ''' that process ends at once, and the next one, reading the options from disk, opens the tab,
    ''' the split, the tool windows and the windows' places that the first left (the restriction
    ''' list also where it was closed and opened again).
    ''' </summary>
    <Fact>
    Public Sub Exit_KeepsTheLayoutForTheNextStart()
        Dim record As String = AppDomain.CurrentDomain.BaseDirectory & "exit-layout.txt"
        Dim resList As Func(Of CMainForm, Form) = Function(form) Part(Of Form)(form, "m_resList")
        Dim split As Func(Of CMainForm, Single) = Function(form) CSng(Part(Of Control)(form, "m_leftPanel").Width / form.Width)

        Select Case Environment.GetEnvironmentVariable(EXIT_STEP)
            Case "exit"
                RunMain(True, Sub(form)
                                  Dim toggle As MenuItem = Part(Of MenuItem)(form, "m_toolsRestrictionList")
                                  Dim placed As Rectangle
                                  Part(Of TabControl)(form, "m_cardListTabs").SelectedIndex = 1
                                  Part(Of MenuItem)(form, "m_toolsFinder").PerformClick()
                                  Part(Of Control)(form, "m_hsplit").Left += 40
                                  form.Location = New Point(60, 40)
                                  toggle.PerformClick()
                                  resList(form).Location = New Point(20, 30)
                                  PumpUntil(Function() False, 2)
                                  placed = resList(form).Bounds
                                  toggle.PerformClick()
                                  toggle.PerformClick()
                                  PumpUntil(Function() resList(form).Bounds = placed, 5)
                                  Assert.Equal(placed, resList(form).Bounds)
                                  File.WriteAllLines(record, {form.Bounds.ToString(), placed.ToString(), split(form).ToString()})
                                  Part(Of MenuItem)(form, "m_fileExit").PerformClick()
                              End Sub, keep:=True)
            Case "start"
                Dim recorded As String() = File.ReadAllLines(record)
                RunMain(True, Sub(form)
                                  PumpUntil(Function() form.Bounds.ToString() = recorded(0), 5)
                                  Assert.Equal(recorded(0), form.Bounds.ToString())
                                  Assert.Equal(recorded(1), resList(form).Bounds.ToString())
                                  Assert.Equal(1, Part(Of TabControl)(form, "m_cardListTabs").SelectedIndex)
                                  Assert.True(Part(Of Form)(form, "m_cardFinder").Visible)
                                  Assert.Equal(CSng(recorded(2)), split(form), 2)
                              End Sub, layout:=Layout(New COptions()))
            Case Else
                Dim putBack As Action = SavedOptions()
                Using manager As Process = StartDesktop("openbox"), tray As Process = StartDesktop("trayer")
                    Try
                        For Each [step] As String In {"exit", "start"}
                            Dim info As New ProcessStartInfo("mono", "xunit.console.exe RoninTests.dll -noshadow -method " & GetType(DesktopTests).FullName & ".Exit_KeepsTheLayoutForTheNextStart")
                            info.UseShellExecute = False
                            info.RedirectStandardOutput = True
                            info.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
                            info.EnvironmentVariables(EXIT_STEP) = [step]
                            Using run As Process = Process.Start(info)
                                Dim output As Threading.Tasks.Task(Of String) = run.StandardOutput.ReadToEndAsync()
                                Dim ended As Boolean = run.WaitForExit(30000)
                                If Not ended Then run.Kill()
                                ' (the process's own exit code may tell of Mono's shutdown, not of the test)
                                Assert.True(ended AndAlso output.Result.Contains("Total: 1, Errors: 0, Failed: 0"), [step] & ": " & output.Result)
                            End Using
                        Next
                    Finally
                        tray.Kill()
                        manager.Kill()
                        File.Delete(record)
                        putBack()
                    End Try
                End Using
        End Select
    End Sub
End Class
