Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports Ronin
Imports Ronin.WebServiceStandIn

' The program's windows and its Shared state (CGlobals) are used by one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as CMain.Main starts it, and reaches its controls.
''' </summary>
Friend Module TestProgram

    ''' <summary>
    ''' Runs CMain.Main (offline or online) and, once the main window shows, the job on its
    ''' thread; then closes it. Any other window shown meanwhile (a message box) goes to onOther.
    ''' The user's options that the run changes are put back, unless keep. layout, as Layout gives
    ''' it, is the window layout the run starts with (else the first tab, no tool windows).
    ''' </summary>
    Sub RunMain(ByVal offline As Boolean, ByVal job As Action(Of CMainForm), Optional ByVal onOther As Action(Of Form) = Nothing, Optional ByVal layout As Object() = Nothing, Optional ByVal keep As Boolean = False)
        Dim failure As Exception = Nothing, started As Boolean
        Dim onIdle As EventHandler = _
            Sub()
                ' the windows of this run (those of earlier runs stay open on their own threads)
                For Each form As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso Not f.InvokeRequired).ToArray()
                    If TypeOf form Is CMainForm AndAlso Not started Then
                        started = True
                        Try
                            job(CType(form, CMainForm))
                        Catch ex As Exception
                            failure = ex
                        End Try
                        If Not form.IsDisposed Then form.Close()
                    ElseIf Not TypeOf form Is CMainForm AndAlso Not TypeOf form Is CSplash AndAlso onOther IsNot Nothing Then
                        onOther(form)
                    End If
                Next
            End Sub
        Dim options As New COptions()
        Dim putBack As Action = SavedOptions()
        Dim start As Object() = If(layout, New Object() {offline, 0, options.Window.SplitPercent, False, False, False, True})
        Dim main As New Thread(Sub() CMain.Main(New String() {}))

        options.Startup.OfflineMode = CBool(start(0)) : options.Window.ActiveTabPage = CInt(start(1)) : options.Window.SplitPercent = CSng(start(2))
        options.Window.ShowCardFinder = CBool(start(3)) : options.Window.ShowRestrictionList = CBool(start(4))
        options.CardFinder.AlwaysOnTop = CBool(start(5)) : options.CardFinder.SynchronizeView = CBool(start(6))
        ' Each run has its own UI thread; a synchronization context left by an earlier run would
        ' take the completions of this run's downloads.
        WindowsFormsSynchronizationContext.AutoInstall = False
        AddHandler Application.Idle, onIdle
        main.SetApartmentState(ApartmentState.STA)
        main.Start()
        Dim ended As Boolean = main.Join(90000)
        RemoveHandler Application.Idle, onIdle
        If Not keep Then putBack()
        Assert.True(ended, "the main window did not open and close")
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' The program's options as they stand; the action returned puts them back and removes those
    ''' set since.
    ''' </summary>
    Function SavedOptions() As Action
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Brinonex Group\RONIN")
        Dim names As String() = key.GetValueNames()
        Dim values As Object() = names.Select(Function(n) key.GetValue(n)).ToArray()
        Return Sub()
                   For Each added As String In key.GetValueNames().Except(names)
                       key.DeleteValue(added)
                   Next
                   For i As Integer = 0 To names.Length - 1
                       key.SetValue(names(i), values(i))
                   Next
               End Sub
    End Function

    ''' <summary>
    ''' The window layout, as RunMain's layout takes it.
    ''' </summary>
    Function Layout(ByVal options As COptions) As Object()
        Return New Object() {options.Startup.OfflineMode, options.Window.ActiveTabPage, options.Window.SplitPercent, options.Window.ShowCardFinder,
                             options.Window.ShowRestrictionList, options.CardFinder.AlwaysOnTop, options.CardFinder.SynchronizeView}
    End Function

    ''' <summary>
    ''' A form's or control's member by its name in the program (designer fields are properties).
    ''' </summary>
    Function Part(Of T)(ByVal owner As Object, ByVal name As String) As T
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim prop As PropertyInfo = owner.GetType().GetProperty(name, flags)
        Return CType(If(prop IsNot Nothing, prop.GetValue(owner, Nothing), owner.GetType().GetField(name, flags).GetValue(owner)), T)
    End Function

    ''' <summary>
    ''' The shipped Card Registry, opened from where the program takes it (beside the tests).
    ''' </summary>
    Function OpenRegistry() As ZalreNo.Application.Databases.Yugioh.CDatabase
        Dim db As New ZalreNo.Application.Databases.Yugioh.CDatabase(CDataFileManager.MasterFileName)
        db.Open(False)
        Return db
    End Function

    Function FindAll(Of T As Control)(ByVal root As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In root.Controls
            If TypeOf child Is T Then found.Add(CType(child, T))
            found.AddRange(FindAll(Of T)(child))
        Next
        Return found
    End Function

    ''' <summary>
    ''' Raises a control's event as its own input handling does, then lets queued work run.
    ''' </summary>
    Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Type() {args.GetType()}, Nothing).Invoke(target, New Object() {args})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Records each message box's title and text, then answers it with Yes or OK; the progress
    ''' windows go on by themselves.
    ''' </summary>
    Function Answer(ByVal boxes As List(Of String)) As Action(Of Form)
        Return Sub(box)
                   If box.GetType().Name <> "MessageBoxForm" Then Return
                   boxes.Add(box.Text & ": " & Part(Of String)(box, "msgbox_text"))
                   FindAll(Of Button)(box).First(Function(b) b.Text.Replace("&", "") = "Yes" OrElse b.Text = "OK").PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Lets the window system's events reach the program until done, for at most seconds.
    ''' </summary>
    Sub PumpUntil(ByVal done As Func(Of Boolean), ByVal seconds As Integer)
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        While Not done() AndAlso Date.Now < deadline
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>
    ''' Runs job and returns the text of the count documents it printed, in turn, as pdftotext reads
    ''' it with the reading options: the printer stand-in writes each print job as a PDF file in
    ''' ~/PDF, a little after the program has sent it.
    ''' </summary>
    Function Printed(ByVal count As Integer, ByVal job As Action, Optional ByVal reading As String = "-layout") As String()
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim known As String() = If(Directory.Exists(folder), Directory.GetFiles(folder), New String() {})
        Dim texts As New List(Of String)
        Dim deadline As Date

        job()
        deadline = Date.Now.AddSeconds(30 + 5 * count)
        Do
            texts.Clear()
            If Directory.Exists(folder) Then
                For Each pdf As String In Directory.GetFiles(folder).Except(known).OrderBy(Function(f) File.GetLastWriteTime(f))
                    Dim reader As New ProcessStartInfo("pdftotext", reading & " """ & pdf & """ -")
                    reader.UseShellExecute = False
                    reader.RedirectStandardOutput = True
                    reader.RedirectStandardError = True
                    Using run As Process = Process.Start(reader)
                        Dim text As String = run.StandardOutput.ReadToEnd()
                        run.WaitForExit()
                        If run.ExitCode = 0 Then texts.Add(text)
                    End Using
                Next
            End If
            If texts.Count >= count OrElse Date.Now > deadline Then Exit Do
            Thread.Sleep(500)
        Loop
        Assert.Equal(count, texts.Count)
        Return texts.ToArray()
    End Function

    ''' <summary>
    ''' Chooses a card in the Cards list, as a click on it does.
    ''' </summary>
    Sub ClickCard(ByVal form As CMainForm, ByVal name As String)
        Part(Of ListView)(Part(Of CCardListView)(form, "m_cardListView"), "m_listView").Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = name).Selected = True
    End Sub

    Sub Enter(ByVal box As TextBox, ByVal text As String)
        box.Text = text
        Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Return))
    End Sub

    Sub ClickNode(ByVal tree As TreeView, ByVal node As TreeNode)
        Application.DoEvents()
        node.EnsureVisible()
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, node.Bounds.X + 2, node.Bounds.Y + 2, 0)
        Raise(tree, "OnMouseDown", click)
        Raise(tree, "OnMouseUp", click)
    End Sub
End Module

''' <summary>
''' The web service stand-in on a free loopback port, serving a copy of the shipped registry.
''' </summary>
Friend Class CStandIn
    Implements IDisposable

    Public ReadOnly Registry As String = Path.Combine(Path.GetTempPath(), "ronin-tests-" & Guid.NewGuid().ToString("N") & ".edb")
    Public ReadOnly Proxy As WebProxy
    Private ReadOnly m_service As CWebService

    Public Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Proxy = New WebProxy("127.0.0.1", CType(probe.LocalEndpoint, IPEndPoint).Port)
        probe.Stop()

        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ronin_en.edb"), Registry)
        m_service = New CWebService(Proxy.Address.Port, Registry)
        Dim server As New Thread(AddressOf m_service.Run)
        server.IsBackground = True
        server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_service.Close()
        File.Delete(Registry)
    End Sub
End Class

''' <summary>
''' The user's data out of the way while it lives: the favorites in a fresh folder (XDG_DATA_HOME
''' under Mono), and the offline rulings put aside, so that there are none.
''' </summary>
Friend Class CUserData
    Implements IDisposable

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "ronin-data-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_saved As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
    Private ReadOnly m_rulings As String = CDataFileManager.RulingsFileName

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", m_folder)
        Directory.CreateDirectory(CDataFileManager.RulingsFolderName)
        If File.Exists(m_rulings) Then File.Move(m_rulings, m_rulings & ".tests")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", m_saved)
        If Directory.Exists(m_folder) Then Directory.Delete(m_folder, True)
        File.Delete(m_rulings)
        If File.Exists(m_rulings & ".tests") Then File.Move(m_rulings & ".tests", m_rulings)
    End Sub
End Class
