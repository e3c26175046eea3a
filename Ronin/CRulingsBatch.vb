' Collects card IDs and downloads the rulings text for each card from a web service, one card at a
' time. DownloadAll pairs each request with a CNetRulings handler whose callbacks record the
' outcome and set an event. The calling thread polls that event every 10 ms while pumping Windows
' messages, so the form stays responsive. On failure the user may retry the same card or cancel
' the rest of the batch. Rulings are stored under the card's key and read back through the default
' Item property.
Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports brinonex.webservices.yugioh
Imports ZalreNo.Application.Databases.Yugioh

Public Class CRulingsBatch
#Region "Private Class"
    ''' <summary>
    ''' Receives the request callbacks. Each callback records the outcome and then sets m_evt, which
    ''' ends DownloadAll's wait loop. A result that is not a string array turns success into
    ''' failure, with the cast exception kept as the error.
    ''' </summary>
    Private Class CNetRulings : Implements IWebRequestHandler
        Public Sub New(ByVal cardName As String)
            Me.m_cardName = cardName
        End Sub

#Region "IWebRequestHandler Implementation"
        Public Sub OnCancel(ByVal state As Object) Implements IWebRequestHandler.OnCancel
            Me.m_success = False
            Me.m_error = New WebException("Operation Cancelled", WebExceptionStatus.RequestCanceled)
            Me.m_evt.Set()
        End Sub

        Public Sub OnFailure(ByVal state As Object, ByVal ex As System.Exception) Implements IWebRequestHandler.OnFailure
            Me.m_success = False
            Me.m_error = ex
            Me.m_evt.Set()
        End Sub

        Public Sub OnSuccess(ByVal state As Object, ByVal result As Object) Implements IWebRequestHandler.OnSuccess
            Me.m_success = True
            Try
                Me.m_rulings = CType(result, String())
            Catch ex As Exception
                Me.m_success = False
                Me.m_error = ex
            End Try
            Me.m_evt.Set()
        End Sub
#End Region
#Region "Public Properties"
        Public ReadOnly Property CardName() As String
            Get
                Return Me.m_cardName
            End Get
        End Property
        Public ReadOnly Property [Error]() As System.Exception
            Get
                Return Me.m_error
            End Get
        End Property
        Public ReadOnly Property Rulings() As String()
            Get
                Return Me.m_rulings
            End Get
        End Property
        Public ReadOnly Property Succeeded() As Boolean
            Get
                Return Me.m_success
            End Get
        End Property
        Public ReadOnly Property WaitHandle() As System.Threading.WaitHandle
            Get
                Return Me.m_evt
            End Get
        End Property
#End Region

#Region "Private Members"
        Private m_cardName As String
        Private m_evt As New AutoResetEvent(False)
        Private m_success As Boolean = False
        Private m_rulings As String()
        Private m_error As System.Exception
#End Region
    End Class
#End Region

#Region "Public Events"
    Public Event BeginDownload(ByVal cardName As String)
    Public Event EndDownload(ByVal cardName As String)
#End Region
#Region "Private Data"
    ''' <summary>
    ''' Milliseconds to wait on the handler's event before processing pending UI messages again.
    ''' </summary>
    Private Const WAIT_TIMEOUT As Integer = 10
    Private Const ERROR_TITLE As String = "Unable to download rulings"
    ''' <summary>
    ''' Keys are card Guids. Values are Nothing until a card is downloaded, then its rulings array.
    ''' </summary>
    Private m_col As Specialized.HybridDictionary
#End Region
#Region "Public Interface"
    ''' <summary>
    ''' The keys are copied to an ArrayList first because the loop writes results back into m_col
    ''' while going through them. Returns OK when every card succeeds and Cancel when the user
    ''' stops. With no cards it returns the default DialogResult, None.
    ''' </summary>
    Public Function DownloadAll(ByVal parentForm As Windows.Forms.Form, ByVal dbs As CDatabase) As Windows.Forms.DialogResult
        Dim action As DialogResult
        Dim netRulings As CNetRulings, req As CWebRequestContext
        Dim cardid As Guid, cardName As String, msg As String
        Dim params As CWebRequestParams
        Dim buf As New ArrayList(Me.m_col.Keys)
        For Each cardid In buf
            ' Starting at Retry makes the inner loop repeat until a download succeeds (OK) or the
            ' user picks Cancel in the error dialog.
            action = Windows.Forms.DialogResult.Retry
            Do
                cardName = dbs.GetCardDisplayInfo(cardid).Name
                RaiseEvent BeginDownload(cardName)

                netRulings = New CNetRulings(cardName)
                params = New CWebRequestParams(netRulings, parentForm)
                params.ProxyServer = CGlobals.Options.Proxy.CreateWebProxy()
                params.State = cardName
                req = CGetRulingsByName.Invoke(params, cardName)
                ' DoEvents keeps the form processing messages while the request runs on another
                ' thread.
                Do While Not netRulings.WaitHandle.WaitOne(CRulingsBatch.WAIT_TIMEOUT, False)
                    Windows.Forms.Application.DoEvents()
                Loop
                ' A new handler and event are created for every attempt, so this one is closed
                ' once it has fired. Its results are plain fields and are still readable
                ' afterwards.
                netRulings.WaitHandle.Close()
                If netRulings.Succeeded Then
                    Me.m_col(cardid) = netRulings.Rulings
                    action = Windows.Forms.DialogResult.OK
                    RaiseEvent EndDownload(cardName)
                Else
                    msg = "An error occurred downloading rulings information." & ControlChars.CrLf & ControlChars.CrLf
                    msg &= "[" & netRulings.Error.Source & "]" & ControlChars.CrLf
                    msg &= netRulings.Error.Message & ControlChars.CrLf & ControlChars.CrLf
                    msg &= "Do you wish to continue downloading rulings information?"
                    action = MessageBox.Show(parentForm, msg, CRulingsBatch.ERROR_TITLE, MessageBoxButtons.RetryCancel, MessageBoxIcon.Error)
                End If
            Loop While action = Windows.Forms.DialogResult.Retry
            ' Cancel ends the whole batch; cards that already succeeded keep their rulings.
            If action = Windows.Forms.DialogResult.Cancel Then Exit For
        Next
        Return action
    End Function
    Public ReadOnly Property Count() As Integer
        Get
            Return Me.m_col.Count
        End Get
    End Property
    ''' <summary>
    ''' Duplicate IDs are ignored; a new ID starts with Nothing until DownloadAll fills it.
    ''' </summary>
    Public Sub Add(ByVal cardid As Guid)
        If Me.m_col.Contains(cardid) Then Exit Sub
        Me.m_col.Add(cardid, Nothing)
    End Sub
    ''' <summary>
    ''' Returns Nothing both for unknown IDs and for IDs whose rulings have not been downloaded.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal cardid As Guid) As String()
        Get
            If Not Me.m_col.Contains(cardid) Then Return Nothing
            Return DirectCast(Me.m_col.Item(cardid), String())
        End Get
    End Property
#End Region
#Region "New Instance"
    Public Sub New()
        Me.m_col = New Specialized.HybridDictionary()
    End Sub
#End Region
End Class
