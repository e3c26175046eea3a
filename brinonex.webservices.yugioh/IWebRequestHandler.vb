' Defines callbacks for a web request's success, failure or cancellation, with matching delegate
' types.
Option Strict On
Public Interface IWebRequestHandler
	Sub OnCancel(ByVal state As Object)
	Sub OnFailure(ByVal state As Object, ByVal ex As System.Exception)
	Sub OnSuccess(ByVal state As Object, ByVal result As Object)
End Interface

''' <summary>
''' Each delegate mirrors an interface method, so AddressOf can bind a handler's method to it.
''' </summary>
Public Delegate Sub WebRequestSuccess(ByVal state As Object, ByVal result As Object)
Public Delegate Sub WebRequestFailure(ByVal state As Object, ByVal ex As System.Exception)
Public Delegate Sub WebRequestCancel(ByVal state As Object)
