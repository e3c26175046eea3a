Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization

Namespace eltanor

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="brinonex.webservices.yugiohBinding", [Namespace]:="usn:brinonex.webservices.yugioh"),  _
     SoapIncludeAttribute(GetType(Serie)),  _
     SoapIncludeAttribute(GetType(Card)),  _
     SoapIncludeAttribute(GetType(Ruling)),  _
     SoapIncludeAttribute(GetType(Print))>  _
    Public Class empyrewebservicesyugioh
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        '''<remarks/>
        Public Sub New()
            ' The base constructor runs before Url is assigned. Each Invoke helper in
            ' CWebServices.vb creates a new CWebServices and sets only Proxy and KeepAlive, so
            ' every helper call goes to this default endpoint.
            MyBase.New
            ' Default endpoint. Set Url on an instance to call a different server.
            Me.Url = "http://www.eltanor.example/webservices/brinonex.webservices.yugioh.php"
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.eltanor.example/webservices/brinonex.webservices.yugioh.php/UpdateSchema", RequestNamespace:="usn:brinonex.webservices.yugioh", ResponseNamespace:="usn:brinonex.webservices.yugioh")>  _
        Public Function UpdateSchema(ByVal usn As String, ByVal langcode As String) As <System.Xml.Serialization.SoapElementAttribute("return")> dmCards
            ' Invoke returns the response parts in order, and the single return value is at index
            ' 0.
            Dim results() As Object = Me.Invoke("UpdateSchema", New Object() {usn, langcode})
            ' CType under Option Strict Off passes a Nothing result through as Nothing, and it
            ' throws InvalidCastException if the deserialized object is not a dmCards. Every
            ' operation below uses the same cast pattern.
            Return CType(results(0),dmCards)
        End Function

        '''<remarks/>
        Public Function BeginUpdateSchema(ByVal usn As String, ByVal langcode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns at once. The callback runs when the response arrives, and asyncState is
            ' available to it as AsyncState.
            Return Me.BeginInvoke("UpdateSchema", New Object() {usn, langcode}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndUpdateSchema(ByVal asyncResult As System.IAsyncResult) As dmCards
            ' EndInvoke rethrows any error from the call, such as a SoapException or a
            ' WebException, which is why callers wrap the End methods in Try.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' None of the Invoke helper classes in CWebServices.vb wrap UpdateSchema. A caller
            ' using BeginUpdateSchema must call this itself, with the IAsyncResult from
            ' BeginUpdateSchema, and handle what it throws.
            Return CType(results(0),dmCards)
        End Function

        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.eltanor.example/webservices/brinonex.webservices.yugioh.php/GetCardRulingsByName", RequestNamespace:="usn:brinonex.webservices.yugioh", ResponseNamespace:="usn:brinonex.webservices.yugioh")>  _
        Public Function GetCardRulingsByName(ByVal cardName As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String()
            ' This synchronous form blocks the calling thread until the response arrives or the
            ' client's Timeout elapses. CGetRulingsByName uses the Begin and End pair instead, so
            ' its caller is not blocked.
            Dim results() As Object = Me.Invoke("GetCardRulingsByName", New Object() {cardName})
            ' If the server returns Nothing, this returns Nothing, not an empty array.
            Return CType(results(0),String())
        End Function

        '''<remarks/>
        Public Function BeginGetCardRulingsByName(ByVal cardName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' BeginInvoke looks up the operation by the name string, so the SOAP action and
            ' namespaces come from the attribute on GetCardRulingsByName. The string must keep
            ' matching that method's name.
            Return Me.BeginInvoke("GetCardRulingsByName", New Object() {cardName}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndGetCardRulingsByName(ByVal asyncResult As System.IAsyncResult) As String()
            ' CGetRulingsByName.WebCallback reaches this only after the request has completed or
            ' been aborted, so EndInvoke does not wait. Whatever it throws decides whether that
            ' callback reports OnCancel or OnFailure.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The array reaches the success handler typed as Object, so the handler has to cast it
            ' back to String() and allow for Nothing.
            Return CType(results(0),String())
        End Function

        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.eltanor.example/webservices/brinonex.webservices.yugioh.php/Ping", RequestNamespace:="usn:brinonex.webservices.yugioh", ResponseNamespace:="usn:brinonex.webservices.yugioh")> _
        Public Function Ping() As <System.Xml.Serialization.SoapElementAttribute("return")> Boolean
            ' New Object(-1) {} is a zero-length array, because Ping takes no arguments.
            Dim results() As Object = Me.Invoke("Ping", New Object(-1) {})
            ' A Nothing return value converts to False under CType.
            Return CType(results(0), Boolean)
        End Function

        '''<remarks/>
        Public Function BeginPing(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' CPingServer.Invoke calls this with its WebCallback and a CWebRequestState. The
            ' callback recovers this instance from that state to call EndPing.
            Return Me.BeginInvoke("Ping", New Object(-1) {}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndPing(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' CPingServer.WebCallback calls this inside its Try, so a SOAP fault from the server
            ' ends up in OnFailure rather than being thrown to the caller.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' As in Ping, Nothing converts to False, and the Boolean is boxed into the Object
            ' passed to OnSuccess. A False answer from the server therefore still arrives as a
            ' success, never through OnFailure.
            Return CType(results(0), Boolean)
        End Function

        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.eltanor.example/webservices/brinonex.webservices.yugioh.php/GetAllRulings", RequestNamespace:="usn:brinonex.webservices.yugioh", ResponseNamespace:="usn:brinonex.webservices.yugioh")>  _
        Public Function GetAllRulings() As <System.Xml.Serialization.SoapElementAttribute("return")> Ruling()
            Dim results() As Object = Me.Invoke("GetAllRulings", New Object(-1) {})
            Return CType(results(0),Ruling())
        End Function

        '''<remarks/>
        Public Function BeginGetAllRulings(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' CGetAllRulings wraps the IAsyncResult returned here in a CWebRequestContext, whose
            ' constructor casts it to WebClientAsyncResult for Cancel and WaitHandle.
            Return Me.BeginInvoke("GetAllRulings", New Object(-1) {}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndGetAllRulings(ByVal asyncResult As System.IAsyncResult) As Ruling()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' CGetAllRulings.WebCallback calls this on the instance that began the call. The
            ' Ruling() array reaches OnSuccess typed as Object and may be Nothing.
            Return CType(results(0),Ruling())
        End Function

        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.eltanor.example/webservices/brinonex.webservices.yugioh.php/GetLatestDatabaseVer" & _
                "sion", RequestNamespace:="", ResponseNamespace:="")> _
        Public Function GetLatestDatabaseVersion(<System.Xml.Serialization.SoapElementAttribute("roninVersion")> ByVal roninVersion As String) As <System.Xml.Serialization.SoapElementAttribute("return")> RoninDB
            ' Unlike the other operations, this one is mapped with empty request and response
            ' namespaces.
            Dim results() As Object = Me.Invoke("GetLatestDatabaseVersion", New Object() {roninVersion})
            ' The result is a RoninDB holding two strings, MD5 and URL. This proxy only
            ' deserializes them and checks neither.
            Return CType(results(0),RoninDB)
        End Function

        '''<remarks/>
        Public Function BeginGetLatestDatabaseVersion(ByVal roninVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' roninVersion is sent under the element name set by SoapElementAttribute on
            ' GetLatestDatabaseVersion, because BeginInvoke uses that method's mapping, which it
            ' finds by name.
            Return Me.BeginInvoke("GetLatestDatabaseVersion", New Object() {roninVersion}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndGetLatestDatabaseVersion(ByVal asyncResult As System.IAsyncResult) As RoninDB
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' CGetLatestDatabaseVersion.WebCallback calls this on the same instance that began the
            ' request, and it passes the RoninDB, or Nothing, to OnSuccess as an Object.
            Return CType(results(0),RoninDB)
        End Function
    End Class

    '''<remarks/>
    <System.Xml.Serialization.SoapTypeAttribute("dmCards", "usn:brinonex.webservices.yugioh")>  _
    Public Class dmCards

        '''<remarks/>
        Public Cards() As Card

        '''<remarks/>
        Public Series() As Serie

        '''<remarks/>
        Public Prints() As Print
    End Class

    '''<remarks/>
    <System.Xml.Serialization.SoapTypeAttribute("Card", "usn:brinonex.webservices.yugioh")>  _
    Public Class Card

        '''<remarks/>
        Public choice As String

        '''<remarks/>
        Public cardid As Long

        '''<remarks/>
        Public name As String

        '''<remarks/>
        Public usn As String
    End Class

    '''<remarks/>
    <System.Xml.Serialization.SoapTypeAttribute("RoninDB", "usn:brinonex.webservices.yugioh")>  _
    Public Class RoninDB

        '''<remarks/>
        Public MD5 As String

        '''<remarks/>
        Public URL As String
    End Class

    '''<remarks/>
    <System.Xml.Serialization.SoapTypeAttribute("Ruling", "usn:brinonex.webservices.yugioh")>  _
    Public Class Ruling

        '''<remarks/>
        Public name As String

        '''<remarks/>
        Public ruling As String
    End Class

    '''<remarks/>
    <System.Xml.Serialization.SoapTypeAttribute("Print", "usn:brinonex.webservices.yugioh")>  _
    Public Class Print

        '''<remarks/>
        Public choice As String

        '''<remarks/>
        Public cardid As Long

        '''<remarks/>
        Public seriesid As Long

        '''<remarks/>
        Public langcode As String

        '''<remarks/>
        Public number As String

        '''<remarks/>
        Public usn As String
    End Class

    '''<remarks/>
    <System.Xml.Serialization.SoapTypeAttribute("Serie", "usn:brinonex.webservices.yugioh")>  _
    Public Class Serie

        '''<remarks/>
        Public choice As String

        '''<remarks/>
        Public seriesid As Long

        '''<remarks/>
        Public code As String

        '''<remarks/>
        Public description As String

        '''<remarks/>
        Public usn As String
    End Class
End Namespace
