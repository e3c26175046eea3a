Imports ZalreNo.Application.Databases.Yugioh

Imports System.ComponentModel

Imports System.Net

Public Class CMain


    Private Shared s_initEvent As New Threading.AutoResetEvent(False)
    Private Shared s_initException As Exception
    Private Shared s_url As String
    Private Shared s_db As CDatabase

    
    <STAThread()> Public Shared Sub Main(ByVal args() As String)
        Dim form As CMainForm
        Dim splash As CSplash


        'make sure our application will look 
        'good/professional on any version of windows
        Application.EnableVisualStyles()
        Application.DoEvents()


        'Instantiate the global options singleton with our initial/run-time
        'options. Note that we do not attempt to load previously saved options
        'yet because functionality in the CDataFileManager class that UserData 
        'depends on has not yet been fully defined.
        CGlobals.Options = New COptions()


        'Locally display the splash screen.
        splash = New CSplash()
        splash.Show()
        splash.Refresh()
        splash.TopMost = False     'important to avoid potential issues during checks


        Try
            'set our global service point manager defaults
            InitServicePointManager()


            '------------------------------------------------------------------------------
            '     Network communications if not in offline mode                           '
            '------------------------------------------------------------------------------
            If CGlobals.Options.Startup.OfflineMode = False Then

                If CGlobals.Options.Startup.Ping = True Then
                    splash.StatusMessage = "Verifying network connectivity"
                    Try
                        VerifyInternetConnection(splash)
                    Catch ex As Exception
                        Dim faultstr As String

                        faultstr = "Network problems are preventing RONIN from communicating " & _
                                    "over the Internet." & vbCrLf & vbCrLf & _
                                    "[" & ex.Source & "]: " & ex.Message & vbCrLf & vbCrLf & _
                                    Chr(149) & " Offline Mode will now be automatically enabled." & vbCrLf & _
                                    Chr(149) & " Please verify your Proxy Server settings, if applicable, from " & _
                                    "the Tools/Options menu." & vbCrLf & _
                                    Chr(149) & " Once the network problem has been corrected, you may " & _
                                    "switch RONIN back into Online Mode via the File menu."

                        MessageBox.Show(splash, faultstr, "RONIN", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        CGlobals.Options.Startup.OfflineMode = True
                    End Try
                End If
            End If


            '------------------------------------------------------------------------------
            '     Application updates if not in offline mode                              '
            '------------------------------------------------------------------------------
            If CGlobals.Options.Startup.OfflineMode = False Then
                Dim check As CNetGetLatestDatabase
                Dim faultstr As String

                splash.StatusMessage = "Checking for updates"
                Try
                    check = CheckForDatabaseUpdates(splash)
                Catch ex As Exception
                    'as when the ping fails, the user is told and we run offline
                    faultstr = "The check for updates could not reach the RONIN web service." & vbCrLf & vbCrLf & _
                                "[" & ex.Source & "]: " & ex.Message & vbCrLf & vbCrLf & _
                                Chr(149) & " Offline Mode will now be automatically enabled."

                    MessageBox.Show(splash, faultstr, "RONIN", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    CGlobals.Options.Startup.OfflineMode = True
                End Try

                If Not IsNothing(check) AndAlso _
                    Not IsNothing(check.MD5) AndAlso _
                    check.MD5.Length > 0 AndAlso _
                    String.Compare(check.MD5, CDataFileManager.MasterMD5, True) <> 0 Then

                    faultstr = "An update to the RONIN Card Registry has become available." & vbCrLf & vbCrLf & _
                                "Download and install this update now?"

                    If MessageBox.Show(splash, faultstr, "Update Available", MessageBoxButtons.YesNo, _
                                                        MessageBoxIcon.Warning) = DialogResult.Yes Then

                        splash.TopMost = True
                        Application.DoEvents()
                        splash.TopMost = False

                        UpdateLocalDatabase(splash, check)
                    End If
                End If

            End If

            'load our local database
            splash.StatusMessage = "Initializing Card Registry"
            LoadLocalDatabase()


            'initialize our favorites file
            splash.StatusMessage = "Initializing Views"
            Try
                Dim dir As String

                dir = CDataFileManager.FavoritesFolderName
                If IO.Directory.Exists(dir) = False Then
                    IO.Directory.CreateDirectory(dir)
                End If
                CGlobals.Favorites = brinonex.datafile.favorites.yugioh.CFavoritesFile.Open(CDataFileManager.FavoritesFileName, True)
            Catch ex As Exception
                Throw New Exception("Unable to open/create favorites data file [" & _
                                        CDataFileManager.FavoritesFileName & "]", ex)
            End Try


            '// Initialize our rulings file
            Try
                Dim dir As String

                dir = CDataFileManager.RulingsFolderName
                If IO.Directory.Exists(dir) = False Then
                    IO.Directory.CreateDirectory(dir)
                End If
                CGlobals.Rulings = brinonex.datafile.rulings.yugioh.CRulingsFile.Open(CDataFileManager.RulingsFileName, True)
                If CGlobals.Rulings.Empty = True Then
                    CGlobals.Rulings.Timestamp = Date.Now
                End If
            Catch ex As Exception
                Throw New Exception("Unable to open/create offline rulings data file [" & _
                                        CDataFileManager.RulingsFileName & "]", ex)
            End Try


        Catch ex As Exception
            Dim err As CUnhandledError

            splash.Dispose()
            err = New CUnhandledError(ex)
            err.ShowDialog()
            err.Dispose()

            Exit Sub
        End Try


        Try
            form = New CMainForm
            form.Bind(s_db)

            form.CreateControl()

            'compact our working set before entering the application's main loop
            CGlobals.CompactWorkingSet()
            splash.Dispose()
            
            'now execute our form's main loop
            Application.Run(form)

        Catch ex As Exception
            Dim err As CUnhandledError

            splash.Dispose()
            err = New CUnhandledError(ex)
            err.ShowDialog()
            err.Dispose()
        End Try


        Try
            'make sure we dispose of our form just in case..
            'there're some occasions with the .NET runtime
            'environment does not really unload COM/ActiveX
            'controls when AppDomain.Unload is called
            form.Dispose()

            'close the database
            s_db.Close()
            CGlobals.Favorites.Dispose()
            CGlobals.Rulings.Dispose()
        Catch
        End Try
    End Sub


    Private Shared Sub LoadDatabaseThread()
        Try
            s_db = New CDatabase(CDataFileManager.MasterFileName)
            s_db.Open(False)
        Catch ex As Exception
            s_initException = ex
        Finally
            s_initEvent.Set()
        End Try
    End Sub

    '
    'this function will increase our default system connection limit in order to combat
    'the delay/hang of an idle Windows Forms application receiving an updated WSDL file
    'through the localhost web server
    '
    Private Shared Sub InitServicePointManager()
        Dim def, cur As Integer

        'get both the current default connection limit
        'and our user option for the connection limit
        def = Net.ServicePointManager.DefaultConnectionLimit
        cur = CGlobals.Options.Startup.ConnectionLimit
        Net.ServicePointManager.DefaultConnectionLimit = Math.Max(def, cur)
    End Sub

    'this function makes sure a local database is present
    'and opens it -- if we think the database is corrupt or
    'unable to support the "consistency check", this function
    'should throw an exception
    Private Shared Sub LoadLocalDatabase()
        If CDataFileManager.MasterExists = False Then _
            Throw New Exception("The Card Registry data file is missing")

        'tries to load the master database in a background thread
        'while pumping windows messages (events) to the UI

        Dim t As New System.Threading.Thread(AddressOf LoadDatabaseThread)

        s_initEvent.Reset()
        s_initException = Nothing
        t.Start()

        While s_initEvent.WaitOne(10, False) = False : Application.DoEvents() : End While
        'guarantee the thread terminates before we return
        t.Join()

        If IsNothing(s_initException) = False Then _
            Throw s_initException
    End Sub


    '
    'this function will check online to see if there's an update
    'available from the RONIN public registry
    '
    Private Shared Function CheckForDatabaseUpdates(ByVal ctl As Control) As CNetGetLatestDatabase
        Dim ctx As Brinonex.WebServices.Yugioh.CWebRequestContext
        Dim check As CNetGetLatestDatabase
        Dim params As Brinonex.WebServices.Yugioh.CWebRequestParams
        Dim ver As String
        Dim dt As DateTime
        Dim dur As TimeSpan
        Dim max As Integer

        'initialize our service worker class with the
        'appropriate member data
        max = CGlobals.Options.Startup.PingTimeout
        check = New CNetGetLatestDatabase(ctl)

        'initialize our service call with the appropriate
        'member data -- note how the Global option parameters
        'are used to configure our call
        ver = GetType(CDatabase).Assembly.GetName.Version.ToString(4)
        params = New Brinonex.WebServices.Yugioh.CWebRequestParams(check, ctl)

        params.ProxyServer = CGlobals.Options.Proxy.CreateWebProxy
        ctx = Brinonex.WebServices.Yugioh.CGetLatestDatabaseVersion.Invoke(params, ver)

        dt = DateTime.Now
        While check.WaitHandle.WaitOne(10, False) = False
            dur = DateTime.Now.Subtract(dt)
            If dur.TotalMilliseconds > max Then ctx.Cancel(False)

            Application.DoEvents()
        End While

        If check.Success = False Then Throw check.Exception
        Return check
    End Function


    '
    'this function will download the update from the RONIN public registry
    '
    Private Shared Sub UpdateLocalDatabase(ByVal splash As CSplash, ByVal check As CNetGetLatestDatabase)
        Dim file As String
        Dim md5 As String
        Dim srm As IO.Stream
        Dim req As WebRequest
        Dim rsp As WebResponse
        Dim ctx As IAsyncResult
        Dim count As Integer
        Dim buffer(8192) As Byte

        '*****************download the update*************************************
        splash.StatusMessage = "Downloading update(s)"

        'first we need to allocate a temporary file for the download
        file = IO.Path.GetTempFileName()

        'now proceed to download the data file
        req = WebRequest.Create(check.Url)
        req.Proxy = CGlobals.Options.Proxy.CreateWebProxy()

        'start an asynchronous download and loop until it completes
        'since this is being done on the UI thread, we need to call
        'Application.DoEvents() periodically
        ctx = req.BeginGetResponse(Nothing, Nothing)
        While ctx.AsyncWaitHandle.WaitOne(10, True) = False : Application.DoEvents() : End While

        'the download should be completed now, open up
        'a response object and truncate our temp file in
        'preperation for the download data to be written
        'to it
        rsp = req.EndGetResponse(ctx)
        srm = IO.File.OpenWrite(file)

        'download the response stream onto the filesystem
        count = rsp.GetResponseStream().Read(buffer, 0, 8192)

        While (count > 0)
            srm.Write(buffer, 0, count)
            count = rsp.GetResponseStream().Read(buffer, 0, 8192)

            Application.DoEvents
        End While

        'close our data stream and response object
        srm.Close()
        rsp.Close()


        '*****************install the update**************************************
        'first verify the hash code of the completed download
        '(makes sure the download completed, matches expectation)
        md5 = brinonex.data.md5.GenerateHashFromFile(file)

        'if the hash code does not match our expectations, show an error...
        If String.Compare(md5, check.MD5, True) <> 0 Then
            Dim msg As String

            msg = "The downloaded update information does not match what " & _
                   "was expected. [MD5 hash code failure]" & vbCrLf & vbCrLf & _
                   "The update operation has been cancelled."

            MessageBox.Show(splash, msg, "Update Operation Failed", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            IO.File.Delete(file)
        Else
            splash.StatusMessage = "Installing update(s)"

            'first backup the data file before replacing it with the contents
            'of the new data file
            CDataFileManager.BackupMaster()

            'replace the master file with the content of the new/patched file
            CDataFileManager.ReplaceMaster(file, True)
        End If


        'exceptions are not caught here -- they are
        'handled at the global level
    End Sub


    Private Shared Sub VerifyInternetConnection(ByVal ctl As Control)
        Dim ctx As Brinonex.WebServices.Yugioh.CWebRequestContext
        Dim ping As CNetPinger
        Dim params As Brinonex.WebServices.Yugioh.CWebRequestParams
        Dim dt As DateTime
        Dim dur As TimeSpan
        Dim max As Integer

        'initialize our service worker class with the
        'appropriate member data
        ping = New CNetPinger(ctl)
        max = CGlobals.Options.Startup.PingTimeout

        'initialize our service call with the appropriate
        'member data -- note how the Global option parameters
        'are used to configure our call
        params = New Brinonex.WebServices.Yugioh.CWebRequestParams(ping, ctl)
        params.ProxyServer = CGlobals.Options.Proxy.CreateWebProxy
        ctx = Brinonex.WebServices.Yugioh.CPingServer.Invoke(params)

        dt = DateTime.Now
        While ping.WaitHandle.WaitOne(10, False) = False
            dur = DateTime.Now.Subtract(dt)
            If dur.TotalMilliseconds > max Then ctx.Cancel(False)

            Application.DoEvents()
        End While

        If ping.Success = False Then Throw ping.Exception
    End Sub


#Region "Update and Ping Classes"

    Private Class CNetPinger
        Implements Brinonex.WebServices.Yugioh.IWebRequestHandler


        Private m_syncControl As Control

        '/////////////////////////////////////////////////////////////////////////////
        '     Our local status/return variables
        '/////////////////////////////////////////////////////////////////////////////
        Private m_success As Boolean = False
        Private m_ex As Exception
        Private m_event As New Threading.AutoResetEvent(False)


        '/////////////////////////////////////////////////////////////////////////////
        '     Constructor
        '/////////////////////////////////////////////////////////////////////////////
        Public Sub New(ByVal syncControl As Control)
            MyBase.New()
            m_syncControl = syncControl
        End Sub

        '/////////////////////////////////////////////////////////////////////////////
        '     Implementation of IWebRequestHandler Members
        '/////////////////////////////////////////////////////////////////////////////
        Public Sub OnCancel(ByVal state As Object) Implements Brinonex.WebServices.Yugioh.IWebRequestHandler.OnCancel
            m_ex = New WebException("The operation timed out", WebExceptionStatus.Timeout)
            m_success = False
            m_event.Set()
        End Sub

        Public Sub OnFailure(ByVal state As Object, ByVal ex As System.Exception) Implements Brinonex.WebServices.Yugioh.IWebRequestHandler.OnFailure
            m_ex = ex
            m_success = False
            m_event.Set()
        End Sub

        Public Sub OnSuccess(ByVal state As Object, ByVal result As Object) Implements Brinonex.WebServices.Yugioh.IWebRequestHandler.OnSuccess
            m_success = True
            m_event.Set()
        End Sub


        '/////////////////////////////////////////////////////////////////////////////
        '     Public Properties
        '/////////////////////////////////////////////////////////////////////////////
        Public ReadOnly Property Exception() As Exception
            Get
                Return m_ex
            End Get
        End Property

        Public ReadOnly Property Success() As Boolean
            Get
                Return m_success
            End Get
        End Property

        Public ReadOnly Property WaitHandle() As Threading.WaitHandle
            Get
                Return m_event
            End Get
        End Property


    End Class

    Private Class CNetGetLatestDatabase
        Implements Brinonex.WebServices.Yugioh.IWebRequestHandler


        Private m_syncControl As Control

        '/////////////////////////////////////////////////////////////////////////////
        '     Our local status/return variables
        '/////////////////////////////////////////////////////////////////////////////
        Private m_success As Boolean = False
        Private m_ex As Exception
        Private m_event As New Threading.AutoResetEvent(False)
        Private m_md5 As String
        Private m_url As String

        '/////////////////////////////////////////////////////////////////////////////
        '     Constructor
        '/////////////////////////////////////////////////////////////////////////////
        Public Sub New(ByVal syncControl As Control)
            MyBase.New()
            m_syncControl = syncControl
        End Sub


        '/////////////////////////////////////////////////////////////////////////////
        '     Implementation of IWebRequestHandler Members
        '/////////////////////////////////////////////////////////////////////////////
        Public Sub OnCancel(ByVal state As Object) Implements Brinonex.WebServices.Yugioh.IWebRequestHandler.OnCancel
            m_ex = New WebException("The operation timed out", WebExceptionStatus.Timeout)
            m_success = False
            m_event.Set()
        End Sub

        Public Sub OnFailure(ByVal state As Object, ByVal ex As System.Exception) Implements Brinonex.WebServices.Yugioh.IWebRequestHandler.OnFailure
            m_ex = ex
            m_success = False
            m_event.Set()
        End Sub

        Public Sub OnSuccess(ByVal state As Object, ByVal result As Object) Implements Brinonex.WebServices.Yugioh.IWebRequestHandler.OnSuccess
            Try
                If IsNothing(result) = False Then
                    Dim db As Brinonex.webservices.yugioh.eltanor.RoninDB

                    db = CType(result, Brinonex.WebServices.Yugioh.eltanor.RoninDB)
                    m_md5 = db.MD5
                    m_url = db.URL
                End If
                m_success = True

            Catch ex As Exception
                m_ex = New Exception("Invalid data type returned by web service")
                m_success = False
            End Try

            m_event.Set()
        End Sub


        '/////////////////////////////////////////////////////////////////////////////
        '     Public Properties
        '/////////////////////////////////////////////////////////////////////////////
        Public ReadOnly Property Exception() As Exception
            Get
                Return m_ex
            End Get
        End Property

        Public ReadOnly Property MD5() As String
            Get
                Return m_md5
            End Get
        End Property

        Public ReadOnly Property Success() As Boolean
            Get
                Return m_success
            End Get
        End Property

        Public ReadOnly Property Url() As String
            Get
                Return m_url
            End Get
        End Property

        Public ReadOnly Property WaitHandle() As Threading.WaitHandle
            Get
                Return m_event
            End Get
        End Property

    End Class


#End Region


End Class




Public Class CWindowIcons

    Private Const ICON_WINDOW_XP As String = "ronin_win.ico"
    Private Const ICON_WINDOW_9X As String = "ronin_win_9x.ico"
    Private Const ICON_TRAY_9X As String = "ronin_tray_9x.ico"


    Private Shared s_window As Icon
    Private Shared s_tray As Icon

    Shared Sub New()
        With Environment.OSVersion
            If .Platform = PlatformID.Win32NT AndAlso _
                (.Version.Major > 5 OrElse _
                (.Version.Major = 5 AndAlso .Version.Minor >= 1)) Then

                s_window = New Icon(GetType(CWindowIcons), ICON_WINDOW_XP)
                s_tray = s_window
            Else
                s_window = New Icon(GetType(CWindowIcons), ICON_WINDOW_9X)
                s_tray = New Icon(GetType(CWindowIcons), ICON_TRAY_9X)
            End If
        End With
    End Sub


    Public Shared ReadOnly Property Tray() As Icon
        Get
            Return s_tray
        End Get
    End Property

    Public Shared ReadOnly Property Window() As Icon
        Get
            Return s_window
        End Get
    End Property

End Class
