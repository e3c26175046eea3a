''' <summary>
''' Holds startup and connection settings read once from registry values under a caller-supplied
''' key, with a default for each missing value. Every property setter changes the in-memory value
''' first and then writes it through, swallowing registry errors. A change therefore lasts for the
''' session even when it cannot be stored.
''' </summary>
Public Class CStartupOptions
    ' -- registry value constants --
    Private Const RVAL_CONNECTIONLIMIT As String = "spmConnectionLimit"
    Private Const RVAL_PING As String = "ping"
    Private Const RVAL_PINGTIMEOUT As String = "pingTimeout"
    Private Const RVAL_OFFLINEMODE As String = "offlineMode"
    Private Const RVAL_SHAREDFAVORITES As String = "shareFavorites"

    ' -- member variables --
    Private m_baseKey As Microsoft.Win32.RegistryKey
    Private m_ping As Boolean
    Private m_pingTimeout As Integer
    Private m_connLimit As Integer
    Private m_offlineMode As Boolean
    Private m_shareFavorites As Boolean

    Public Sub New(ByVal baseKey As Microsoft.Win32.RegistryKey)
        ' -- set base key --
        m_baseKey = baseKey

        ' -- load values from registry --
        m_ping = m_baseKey.GetValue(RVAL_PING, True)
        ' Defaults when a value is absent: ping on, timeout 45000, connection limit 2, and offline
        ' mode and shared favorites off.
        m_pingTimeout = m_baseKey.GetValue(RVAL_PINGTIMEOUT, 45000)
        m_connLimit = m_baseKey.GetValue(RVAL_CONNECTIONLIMIT, 2)
        m_offlineMode = m_baseKey.GetValue(RVAL_OFFLINEMODE, False)
        m_shareFavorites = m_baseKey.GetValue(RVAL_SHAREDFAVORITES, False)

        Return
    End Sub

    ' -- public members --

    Public Property ConnectionLimit() As Integer
        Get
            Return m_connLimit
        End Get
        Set(ByVal Value As Integer)
            ' No range check is made: any integer, including zero or a negative number, is kept
            ' and written.
            m_connLimit = Value
            Try
                m_baseKey.SetValue(RVAL_CONNECTIONLIMIT, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

    Public Property Ping() As Boolean
        Get
            Return m_ping
        End Get
        Set(ByVal Value As Boolean)
            ' The Boolean setters follow the same pattern: field first, then a write whose failure
            ' is ignored.
            m_ping = Value
            Try
                m_baseKey.SetValue(RVAL_PING, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

    Public Property OfflineMode() As Boolean
        Get
            Return m_offlineMode
        End Get
        Set(ByVal Value As Boolean)
            m_offlineMode = Value
            Try
                m_baseKey.SetValue(RVAL_OFFLINEMODE, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

    Public Property PingTimeout() As Integer
        Get
            Return m_pingTimeout
        End Get
        Set(ByVal Value As Integer)
            ' As with ConnectionLimit, the value is stored without checking.
            m_pingTimeout = Value
            Try
                m_baseKey.SetValue(RVAL_PINGTIMEOUT, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

    Public Property SharedFavorites() As Boolean
        Get
            Return m_shareFavorites
        End Get
        Set(ByVal Value As Boolean)
            m_shareFavorites = Value
            Try
                m_baseKey.SetValue(RVAL_SHAREDFAVORITES, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

End Class
