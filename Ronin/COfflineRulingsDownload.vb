' A dialog that downloads all rulings from a web service and, if asked, installs them into the
' global rulings store, then closes itself with OK or Cancel. Load arms a one-shot timer whose
' tick runs the whole job on the UI thread. The nested handler records the outcome of the request
' and signals an event, which the UI thread polls while it advances a progress bar and pumps
' messages. Callers read DownloadedRulings after the dialog closes; it stays Nothing when the
' download fails.
Imports System.Threading

Imports brinonex.webservices.yugioh
Imports brinonex.webservices.yugioh.eltanor

Imports ZalreNo.Application.Databases.Yugioh

''' <summary>
''' COfflineRulingsDownload class provides a simple form which downloads
''' the latest rulings database from the web server and optionally
''' installs them to the local database
''' </summary>
Public Class COfflineRulingsDownload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The polling interval in milliseconds, and also the number of polls per progress step, so the
    ''' bar moves roughly once every 100 ms.
    ''' </summary>
    Private Const PROGRESS_TICK_STEP As Integer = 10

    Private m_dbs As CDatabase
    Private m_step As Integer
    Private m_col As CRulingsCollection
    Private m_install As Boolean

    Public Sub New(ByVal dbs As CDatabase, ByVal install As Boolean)
        MyBase.New()

        InitializeComponent()

        m_dbs = dbs
        m_install = install
    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal args As System.EventArgs) Handles MyBase.Load
        ' Deferring the work to the timer's first tick lets Load return and the form appear before
        ' the blocking loops start.
        m_oneShot.Enabled = True
    End Sub

    Private Sub OnOneShotTimer(ByVal sender As Object, ByVal args As System.EventArgs) Handles m_oneShot.Tick
        ' Disabled first so the job runs only once.
        m_oneShot.Enabled = False

        'Download required rulings from the web server                
        Dim net As CNetGetRulings = New CNetGetRulings(Me)
        Dim params As CWebRequestParams = New CWebRequestParams(net, Me)
        Dim context As CWebRequestContext

        params.ProxyServer = CGlobals.Options.Proxy.CreateWebProxy
        ' The loop below waits on net's wait handle, which each of its three callbacks sets after
        ' recording the result.
        context = CGetAllRulings.Invoke(params)

        'Wait for the connection to complete
        While Not net.WaitHandle.WaitOne(PROGRESS_TICK_STEP, False)
            UpdateProgress()
            Windows.Forms.Application.DoEvents()
        End While

        ' This covers both failure and cancellation; m_col is left unset.
        If (net.Success = False) Then
            CGlobals.StandardError(Me, "Download Failure", "Unable to download rulings", net.Exception)
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        'Save downloaded rulings info
        m_col = New CRulingsCollection(m_dbs, net.Rulings)

        'Re-install the latest rulings to the local machine
        If (m_install = True) Then
            ' The install runs on a background thread and is joined with the same polling pattern,
            ' so the bar keeps moving during the install.
            Dim thread As System.Threading.Thread = New System.Threading.Thread(AddressOf InstallRulings)

            'Initialize thread
            thread.IsBackground = True

            'Start asynchronous worker thread
            thread.Start()
            While Not thread.Join(PROGRESS_TICK_STEP)
                UpdateProgress()
                Windows.Forms.Application.DoEvents()
            End While
        End If


        ' Fills the bar and pauses briefly so the finished state is visible before the dialog
        ' closes.
        m_progress.Value = 100
        m_progress.Refresh()
        System.Threading.Thread.Sleep(250)

        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Public ReadOnly Property DownloadedRulings() As CRulingsCollection
        Get
            Return m_col
        End Get
    End Property

    Private Sub InstallRulings()
        ' The existing global rulings are cleared first, so only downloaded entries remain. An
        ' entry whose Guid key or ArrayList value cannot be cast or stored is skipped, and the
        ' loop continues.
        CGlobals.Rulings.Clear()

        For Each kvp As DictionaryEntry In m_col
            Try
                CGlobals.Rulings.SetRulings(CType(kvp.Key, Guid), CType(kvp.Value, ArrayList))
            Catch e As Exception
            End Try
        Next
    End Sub

    Private Sub UpdateProgress()
        ' The bar goes up by one on every tenth call and wraps from 100 back to 0. It cycles to
        ' show activity and does not show real progress.
        m_step += 1

        If (m_step >= PROGRESS_TICK_STEP) Then
            m_step = 0
            If (m_progress.Value < 100) Then
                m_progress.Value += 1
            Else
                m_progress.Value = 0
            End If
            m_progress.Refresh()
        End If
    End Sub

    'GetAllRulings asynchronous web request handler
    Private Class CNetGetRulings
        Implements IWebRequestHandler
        Private m_syncControl As System.Windows.Forms.Control
        Private m_success As Boolean = False
        Private m_ex As Exception
        ''' <summary>
        ''' Starts unsignaled; releasing it is what ends the UI thread's wait loop.
        ''' </summary>
        Private m_event As Threading.AutoResetEvent = New Threading.AutoResetEvent(False)
        Private m_rulings As eltanor.Ruling()

        Public Sub New(ByVal syncControl As System.Windows.Forms.Control)
            m_syncControl = syncControl
        End Sub

        Public Sub OnCancel(state As Object) Implements IWebRequestHandler.OnCancel
            ' A cancel is reported as a timeout WebException, so the caller has an exception to
            ' show.
            m_ex = New System.Net.WebException("The operation timed out", System.Net.WebExceptionStatus.Timeout)
            m_success = False
            m_event.Set()
        End Sub

        Public Sub OnFailure(state As Object, ex As System.Exception) Implements IWebRequestHandler.OnFailure
            m_ex = ex
            m_success = False
            m_event.Set()
        End Sub

        Public Sub OnSuccess(state As Object, result As Object) Implements IWebRequestHandler.OnSuccess
            Try
                ' A Nothing result still counts as success and leaves Rulings as Nothing; a result
                ' of the wrong type becomes a failure.
                If (IsNothing(result) = False) Then
                    m_rulings = CType(result, eltanor.Ruling())
                End If
                m_success = True
            Catch ex As Exception
                m_ex = New Exception("Invalid data type returned by web service")
                m_success = False
            End Try

            m_event.Set()
        End Sub

        Public ReadOnly Property Exception() As System.Exception
            Get
                Return m_ex
            End Get
        End Property

        Public ReadOnly Property Rulings() As eltanor.Ruling()
            Get
                Return m_rulings
            End Get
        End Property

        Public ReadOnly Property Success() As Boolean
            Get
                Return m_success
            End Get
        End Property

        Public ReadOnly Property WaitHandle() As System.Threading.WaitHandle
            Get
                Return m_event
            End Get
        End Property
    End Class
End Class
