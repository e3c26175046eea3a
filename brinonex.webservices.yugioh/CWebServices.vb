Imports System.Net
Imports System.Web.Services.Protocols
Imports System.Windows.Forms

Public Class CWebServices
  Inherits eltanor.empyrewebservicesyugioh

  Private m_keepAlive As Boolean = True

  ''' <summary>
  ''' Builds each outgoing request itself instead of through the base implementation, so only the
  ''' proxy and keep-alive chosen here are applied. Non-HTTP requests come back unchanged.
  ''' </summary>
  Protected Overrides Function GetWebRequest(ByVal reqUri As Uri) As WebRequest
    Dim request As WebRequest = WebRequest.Create(reqUri)
    Dim httpRequest As HttpWebRequest

    If TypeOf (request) Is HttpWebRequest Then
      httpRequest = CType(request, HttpWebRequest)

      If Not IsNothing(MyBase.Proxy) Then
        httpRequest.Proxy = MyBase.Proxy
      Else
        ' With no proxy given, the request goes direct instead of through the system default
        ' proxy.
        httpRequest.Proxy = GlobalProxySelection.GetEmptyWebProxy
      End If

      ' The class default is True, but every Invoke helper copies CWebRequestParams.KeepAlive,
      ' which defaults to False.
      httpRequest.KeepAlive = m_keepAlive
    End If

    Return request
  End Function

  Public Property KeepAlive() As Boolean
    Get
      Return m_keepAlive
    End Get
    Set(ByVal value As Boolean)
      m_keepAlive = value
    End Set
  End Property
End Class

''' <summary>
''' Per-call state passed as AsyncState to the Begin call. It ties the web service instance that
''' must finish the call to the caller's params.
''' </summary>
Friend Class CWebRequestState
  Private m_params As CWebRequestParams
  Private m_ws As CWebServices
  Private m_tid As Integer

  Sub New(ByVal ws As CWebServices, ByVal [params] As CWebRequestParams)
    m_ws = ws
    m_params = [params]
    ' Hash code of the thread that started the call, exposed as CallingThreadID.
    m_tid = System.Threading.Thread.CurrentThread.GetHashCode
  End Sub

  ''' <summary>
  ''' Runs the callback unmarshalled when there is no sync control, through a blocking
  ''' Control.Invoke when called off the control's thread, and directly otherwise. A control whose
  ''' handle is not yet created reports InvokeRequired as False, so the callback then runs on the
  ''' worker thread.
  ''' </summary>
  Public Shared Sub InvokeCancelHandler(ByVal webState As CWebRequestState)
    Dim state As Object
    Dim ctl As Control
    Dim trigger As WebRequestCancel
    Dim params As CWebRequestParams

    params = webState.Params
    trigger = params.CancelCallback
    ctl = params.Control
    state = params.State

    ' A missing callback is silently skipped.
    If IsNothing(trigger) Then
    ElseIf IsNothing(ctl) Then
      trigger(state)
    ElseIf ctl.InvokeRequired Then
      ' Invoke blocks this thread until the UI thread has run the handler, and it rethrows the
      ' handler's exception here.
      ctl.Invoke(trigger, New Object() {state})
    Else
      trigger(state)
    End If
  End Sub

  Public Shared Sub InvokeFailureHandler(ByVal webState As CWebRequestState, ByVal ex As Exception)
    Dim state As Object
    Dim ctl As Control
    Dim trigger As WebRequestFailure
    Dim params As CWebRequestParams

    params = webState.Params
    trigger = params.FailureCallback
    ctl = params.Control
    state = params.State

    If IsNothing(trigger) Then
    ElseIf IsNothing(ctl) Then
      trigger(state, ex)
    ElseIf ctl.InvokeRequired Then
      ctl.Invoke(trigger, New Object() {state, ex})
    Else
      trigger(state, ex)
    End If

  End Sub

  Public Shared Sub InvokeSuccessHandler(ByVal webState As CWebRequestState, ByVal result As Object)
    Dim state As Object
    Dim ctl As Control
    Dim trigger As WebRequestSuccess
    Dim params As CWebRequestParams

    params = webState.Params
    trigger = params.SuccessCallback
    ctl = params.Control
    state = params.State

    If IsNothing(trigger) Then
    ElseIf IsNothing(ctl) Then
      trigger(state, result)
    ElseIf ctl.InvokeRequired Then
      ctl.Invoke(trigger, New Object() {state, result})
    Else
      trigger(state, result)
    End If
  End Sub

  Public ReadOnly Property CallingThreadID() As Integer
    Get
      Return m_tid
    End Get
  End Property

  Public ReadOnly Property [Params]() As CWebRequestParams
    Get
      Return m_params
    End Get
  End Property

  Public ReadOnly Property WebService() As CWebServices
    Get
      Return m_ws
    End Get
  End Property
End Class

Public Class CWebRequestParams
  Private m_onSuccess As WebRequestSuccess
  Private m_onFailure As WebRequestFailure
  Private m_onCancel As WebRequestCancel
  Private m_state As Object
  Private m_control As Control
  ''' <summary>
  ''' Nothing here means a direct connection, as set up in GetWebRequest.
  ''' </summary>
  Private m_proxy As IWebProxy
  Private m_keepAlive As Boolean = False

  ''' <summary>
  ''' If the handler is itself a Control, it becomes the sync control. Otherwise the callbacks run
  ''' on the thread that completes the web call.
  ''' </summary>
  Public Sub New(ByVal handler As IWebRequestHandler)
    m_onSuccess = AddressOf handler.OnSuccess
    m_onFailure = AddressOf handler.OnFailure
    m_onCancel = AddressOf handler.OnCancel

    If TypeOf (handler) Is Control Then
      m_control = CType(handler, Control)
    End If
  End Sub

  ''' <summary>
  ''' The given sync control, which may be Nothing, is used for marshalling instead of the
  ''' handler.
  ''' </summary>
  Public Sub New(ByVal handler As IWebRequestHandler, ByVal syncControl As Control)
    m_onSuccess = AddressOf handler.OnSuccess
    m_onFailure = AddressOf handler.OnFailure
    m_onCancel = AddressOf handler.OnCancel
    m_control = syncControl
  End Sub

  Public ReadOnly Property CancelCallback() As WebRequestCancel
    Get
      Return m_onCancel
    End Get
  End Property

  Public ReadOnly Property Control() As Control
    Get
      Return m_control
    End Get
  End Property

  Public ReadOnly Property FailureCallback() As WebRequestFailure
    Get
      Return m_onFailure
    End Get
  End Property

  Public Property KeepAlive() As Boolean
    Get
      Return m_keepAlive
    End Get
    Set(ByVal value As Boolean)
      m_keepAlive = value
    End Set
  End Property

  Public Property ProxyServer() As IWebProxy
    Get
      Return m_proxy
    End Get
    Set(ByVal value As IWebProxy)
      m_proxy = value
    End Set
  End Property

  Public Property State() As Object
    Get
      Return m_state
    End Get
    Set(ByVal value As Object)
      m_state = value
    End Set
  End Property

  Public ReadOnly Property SuccessCallback() As WebRequestSuccess
    Get
      Return m_onSuccess
    End Get
  End Property
End Class

''' <summary>
''' Handle returned by each Invoke helper for cancelling or waiting on one call. The cast requires
''' the IAsyncResult to come from a SOAP client Begin call.
''' </summary>
Public Class CWebRequestContext
  Private m_webAsync As WebClientAsyncResult

  Friend Sub New(ByVal async As IAsyncResult)
    m_webAsync = CType(async, WebClientAsyncResult)
  End Sub

  Public Sub Cancel(Optional ByVal wait As Boolean = False)
    ' A completed call is left alone, so a late Cancel never triggers OnCancel.
    If Not m_webAsync.IsCompleted Then
      m_webAsync.Abort()

      If wait Then
        ' Blocks the calling thread until the aborted call has finished.
        m_webAsync.AsyncWaitHandle.WaitOne()
      End If
    End If
  End Sub

  Public ReadOnly Property WaitHandle() As System.Threading.WaitHandle
    Get
      Return m_webAsync.AsyncWaitHandle
    End Get
  End Property
End Class

Public Class CPingServer
  ''' <summary>
  ''' Each call gets its own CWebServices, so concurrent calls never share a client. The params
  ''' only supply the proxy, the keep-alive flag and the callbacks.
  ''' </summary>
  Public Shared Function Invoke(ByVal [params] As CWebRequestParams) As CWebRequestContext
    Dim async As IAsyncResult
    Dim state As CWebRequestState

    ' create a new webservice instance for this call (we can have multiple instances)
    Dim ws As New CWebServices

    ' reset the web client
    ws.Abort()

    ' set the proxy server
    ws.Proxy = [params].ProxyServer

    ' set keep-alive on the socks
    ws.KeepAlive = [params].KeepAlive

    ' create a state object for this call
    state = New CWebRequestState(ws, [params])

    ' call the pingservers method
    async = ws.BeginPing(AddressOf WebCallback, state)

    ' return context so we can cancel the call
    Return New CWebRequestContext(async)
  End Function

  ''' <summary>
  ''' Runs on a worker thread when the response arrives or the request is aborted. EndPing must be
  ''' called on the same instance that began the call, which is why that instance travels in the
  ''' state.
  ''' </summary>
  Private Shared Sub WebCallback(ByVal [async] As IAsyncResult)
    Dim state As CWebRequestState
    Dim result As Object

    ' retrieve the state object, this lets us know what 'call' it was
    state = CType([async].AsyncState, CWebRequestState)

    ' An exception thrown by the success handler is caught below and reported through OnFailure,
    ' so a handler can see OnSuccess and then OnFailure for one call. Exceptions thrown by the
    ' cancel or failure handler are not caught here and escape WebCallback.
    Try
      ' call the end method
      result = state.WebService.EndPing([async])

      ' invoke the success callback
      CWebRequestState.InvokeSuccessHandler(state, result)
    Catch ex As WebException
      ' Cancel on CWebRequestContext aborts the request, and the End call then throws a
      ' WebException with RequestCanceled. That case goes to OnCancel, and every other error
      ' goes to OnFailure.
      If ex.Status = WebExceptionStatus.RequestCanceled Then
        CWebRequestState.InvokeCancelHandler(state)
      Else
        CWebRequestState.InvokeFailureHandler(state, ex)
      End If
    Catch ex As Exception
      CWebRequestState.InvokeFailureHandler(state, ex)
    End Try
  End Sub
End Class

Public Class CGetRulingsByName
  Public Shared Function Invoke(ByVal [params] As CWebRequestParams, ByVal cardName As String) As CWebRequestContext
    Dim async As IAsyncResult
    Dim state As CWebRequestState

    ' create a new webservice instance for this call (we can have multiple instances)
    Dim ws As New CWebServices

    ' reset the web client
    ws.Abort()

    ' set the proxy server
    ws.Proxy = [params].ProxyServer

    ' set keep-alive on the socks
    ws.KeepAlive = [params].KeepAlive

    ' create a state object for this call
    state = New CWebRequestState(ws, [params])

    ' call the rulings by name method
    async = ws.BeginGetCardRulingsByName(cardName, AddressOf WebCallback, state)

    ' return context so we can cancel the call
    Return New CWebRequestContext(async)
  End Function

  Private Shared Sub WebCallback(ByVal [async] As IAsyncResult)
    Dim state As CWebRequestState
    Dim result As Object

    ' retrieve the state object, this lets us know what 'call' it was
    state = CType([async].AsyncState, CWebRequestState)

    ' As in CPingServer, a throwing success handler leads to OnFailure, and a throwing cancel or
    ' failure handler escapes this method.
    Try
      ' call the end method
      result = state.WebService.EndGetCardRulingsByName([async])

      ' invoke the success callback
      CWebRequestState.InvokeSuccessHandler(state, result)
    Catch ex As WebException
      If ex.Status = WebExceptionStatus.RequestCanceled Then
        CWebRequestState.InvokeCancelHandler(state)
      Else
        CWebRequestState.InvokeFailureHandler(state, ex)
      End If
    Catch ex As Exception
      CWebRequestState.InvokeFailureHandler(state, ex)
    End Try
  End Sub
End Class

Public Class CGetLatestDatabaseVersion
  Public Shared Function Invoke(ByVal [params] As CWebRequestParams, roninVersion As String) As CWebRequestContext
    Dim async As IAsyncResult
    Dim state As CWebRequestState

    ' create a new webservice instance for this call (we can have multiple instances)
    Dim ws As New CWebServices

    ' reset the web client
    ws.Abort()

    ' set the proxy server
    ws.Proxy = [params].ProxyServer

    ' set keep-alive on the socks
    ws.KeepAlive = [params].KeepAlive

    ' create a state object for this call
    state = New CWebRequestState(ws, [params])

    ' call the latest database version method
    async = ws.BeginGetLatestDatabaseVersion(roninVersion, AddressOf WebCallback, state)

    ' return context so we can cancel the call
    Return New CWebRequestContext(async)
  End Function

  Private Shared Sub WebCallback(ByVal [async] As IAsyncResult)
    Dim state As CWebRequestState
    Dim result As Object

    ' retrieve the state object, this lets us know what 'call' it was
    state = CType([async].AsyncState, CWebRequestState)

    ' As in CPingServer, a throwing success handler leads to OnFailure, and a throwing cancel or
    ' failure handler escapes this method.
    Try
      ' call the end method
      result = state.WebService.EndGetLatestDatabaseVersion([async])

      ' invoke the success callback
      CWebRequestState.InvokeSuccessHandler(state, result)
    Catch ex As WebException
      If ex.Status = WebExceptionStatus.RequestCanceled Then
        CWebRequestState.InvokeCancelHandler(state)
      Else
        CWebRequestState.InvokeFailureHandler(state, ex)
      End If
    Catch ex As Exception
      CWebRequestState.InvokeFailureHandler(state, ex)
    End Try
  End Sub
End Class

Public Class CGetAllRulings
  Public Shared Function Invoke(ByVal [params] As CWebRequestParams) As CWebRequestContext
    Dim async As IAsyncResult
    Dim state As CWebRequestState

    ' create a new webservice instance for this call (we can have multiple instances)
    Dim ws As New CWebServices

    ' reset the web client
    ws.Abort()

    ' set the proxy server
    ws.Proxy = [params].ProxyServer

    ' set keep-alive on the socks
    ws.KeepAlive = [params].KeepAlive

    ' create a state object for this call
    state = New CWebRequestState(ws, [params])

    ' call the all rulings method
    async = ws.BeginGetAllRulings(AddressOf WebCallback, state)

    ' return context so we can cancel the call
    Return New CWebRequestContext(async)
  End Function

  Private Shared Sub WebCallback(ByVal [async] As IAsyncResult)
    Dim state As CWebRequestState
    Dim result As Object

    ' retrieve the state object, this lets us know what 'call' it was
    state = CType([async].AsyncState, CWebRequestState)

    ' As in CPingServer, a throwing success handler leads to OnFailure, and a throwing cancel or
    ' failure handler escapes this method.
    Try
      ' call the end method
      result = state.WebService.EndGetAllRulings([async])

      ' invoke the success callback
      CWebRequestState.InvokeSuccessHandler(state, result)
    Catch ex As WebException
      If ex.Status = WebExceptionStatus.RequestCanceled Then
        CWebRequestState.InvokeCancelHandler(state)
      Else
        CWebRequestState.InvokeFailureHandler(state, ex)
      End If
    Catch ex As Exception
      CWebRequestState.InvokeFailureHandler(state, ex)
    End Try
  End Sub
End Class
