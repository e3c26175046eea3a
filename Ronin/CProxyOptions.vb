Imports System.Text

''' <summary>
''' Holds proxy settings read from a registry key and turns them into an IWebProxy through
''' CreateWebProxy. Each property setter writes its value to the key at once rather than waiting for
''' a separate save.
''' </summary>
Public Class CProxyOptions

    '================================================================================
    ' Constants
    '================================================================================

    ' Constant values for registry value names
    Private Const RVAL_MODE As String = "proxyMode"
    Private Const RVAL_HOST As String = "proxyHost"
    Private Const RVAL_PORT As String = "proxyPort"
    Private Const RVAL_AUTH As String = "proxyAuthReqd"
    Private Const RVAL_USERNAME As String = "proxyUser"
    ''' <summary>
    ''' The user name and password are stored as Base64 of their ASCII bytes, and the constructor
    ''' reverses this encoding.
    ''' </summary>
    Private Const RVAL_PASSWORD As String = "proxyPassword"

    '================================================================================
    ' Enumerations
    '================================================================================

    ' The proxy mode
    Public Enum ProxyMode
        ''' <summary>
        ''' The registry holds these members as the integers 0, 1 and 2, so their order fixes how
        ''' saved modes are read.
        ''' </summary>
        None
        InternetExplorer
        Manual
    End Enum

    '================================================================================
    ' Members
    '================================================================================

    Private m_baseKey As Microsoft.Win32.RegistryKey

    ''' <summary>
    ''' This is kept as an Integer rather than ProxyMode so it can hold any number read from the
    ''' registry; CreateWebProxy rejects numbers outside the enum.
    ''' </summary>
    Private m_mode As Integer = ProxyMode.InternetExplorer
    Private m_host As String
    Private m_port As Integer
    Private m_auth As Boolean = False
    Private m_userName As String
    Private m_password As String

    '================================================================================
    ' Constructor
    '================================================================================

    Sub New(ByVal baseKey As Microsoft.Win32.RegistryKey)
        m_baseKey = baseKey

        ' Retrieve values from the registry, using defaults where necessary
        m_mode = CType(m_baseKey.GetValue(RVAL_MODE, ProxyMode.InternetExplorer), Integer)
        ' An empty host is the default when none is saved; the host is used only in Manual mode.
        m_host = CType(m_baseKey.GetValue(RVAL_HOST, ""), String)
        ' Port 80 is assumed when none is stored.
        m_port = CType(m_baseKey.GetValue(RVAL_PORT, 80), Integer)

        ' A missing value defaults to an empty string, which decodes to zero bytes and so to an
        ' empty name. A stored value that is not valid Base64 makes FromBase64String throw, and
        ' the constructor does not catch it.
        Dim userNameBytes() As Byte = Convert.FromBase64String(CType(m_baseKey.GetValue(RVAL_USERNAME, ""), String))
        Dim passwordBytes() As Byte = Convert.FromBase64String(CType(m_baseKey.GetValue(RVAL_PASSWORD, ""), String))
        m_auth = CType(m_baseKey.GetValue(RVAL_AUTH, False), Boolean)

        ' ASCII decoding mirrors the encoding used by the UserName and Password setters.
        m_userName = ASCIIEncoding.ASCII.GetString(userNameBytes)
        m_password = ASCIIEncoding.ASCII.GetString(passwordBytes)
    End Sub

    '================================================================================
    ' Methods
    '================================================================================

    Public Function CreateWebProxy() As System.Net.IWebProxy
        ' Returns a web proxy for use in internet communications based on the
        ' current settings
        Dim proxy As System.Net.IWebProxy

        ' The Select works on the raw integer, so a registry value outside the enum reaches Case
        ' Else.
        Select Case m_mode
            Case ProxyMode.None
                ' This returns at once, so no credentials are ever attached when no proxy is used.
                Return System.Net.GlobalProxySelection.GetEmptyWebProxy
            Case ProxyMode.InternetExplorer
                ' This uses the system's configured proxy settings.
                proxy = System.Net.WebProxy.GetDefaultProxy
            Case ProxyMode.Manual
                proxy = New System.Net.WebProxy(m_host, m_port)
            Case Else
                ' Only mode integers other than 0, 1 or 2 reach this branch.
                Throw New Exception("Invalid Proxy Server Mode")
        End Select

        ' When authentication is on, the decoded name and password are attached to both the system
        ' proxy and the manual proxy.
        If m_auth Then
            proxy.Credentials = New System.Net.NetworkCredential(m_userName, m_password)
        End If

        Return proxy
    End Function

    '================================================================================
    ' Properties
    '================================================================================

    Public Property AuthenticationRequired() As Boolean
        Get
            Return m_auth
        End Get
        Set(ByVal Value As Boolean)
            m_auth = Value
            ' As with every setter here, the value changes in memory even when the registry write
            ' fails.
            Try
                m_baseKey.SetValue(RVAL_AUTH, Value)
            Catch
            End Try
        End Set
    End Property

    Public Property Host() As String
        Get
            Return m_host
        End Get
        Set(ByVal Value As String)
            m_host = Value
            Try
                m_baseKey.SetValue(RVAL_HOST, Value)
            Catch
            End Try
        End Set
    End Property

    Public Property Mode() As ProxyMode
        Get
            Return CType(m_mode, ProxyMode)
        End Get
        Set(ByVal Value As ProxyMode)
            ' The enum is stored as its integer, so Manual is written as the DWORD 2.
            m_mode = Value
            Try
                m_baseKey.SetValue(RVAL_MODE, m_mode)
            Catch
            End Try
        End Set
    End Property

    Public Property Password() As String
        Get
            Return m_password
        End Get
        Set(ByVal Value As String)
            m_password = Value
            Try
                ' The password is encoded as ASCII bytes and then Base64, so "ab" is stored as
                ' "YWI=". Characters outside ASCII become '?', so they do not survive a reload. A
                ' Nothing value makes GetBytes throw, which is caught and leaves the registry
                ' unchanged.
                m_baseKey.SetValue(RVAL_PASSWORD, Convert.ToBase64String(ASCIIEncoding.ASCII.GetBytes(m_password)))
            Catch
            End Try
        End Set
    End Property

    ' Port which is used for all communications
    Public Property Port() As Integer
        Get
            Return m_port
        End Get
        Set(ByVal Value As Integer)
            ' No range check is made, so the port is stored exactly as given.
            m_port = Value
            Try
                m_baseKey.SetValue(RVAL_PORT, Value)
            Catch
            End Try
        End Set
    End Property

    ' Account name and password to use if necessary
    Public Property UserName() As String
        Get
            Return m_userName
        End Get
        Set(ByVal Value As String)
            m_userName = Value
            Try
                ' This uses the same ASCII-then-Base64 scheme as the password, with the same loss
                ' of non-ASCII characters and the same handling of Nothing.
                m_baseKey.SetValue(RVAL_USERNAME, Convert.ToBase64String(ASCIIEncoding.ASCII.GetBytes(m_userName)))
            Catch
            End Try
        End Set
    End Property

End Class
