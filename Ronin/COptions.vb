' Opens one per-user registry key, creating it if absent, and hands that same key to every option
' group, so all settings live under it. The groups are built once in the constructor and exposed
' through read-only properties.
Imports Microsoft.Win32

Public Class COptions
    Private Const BASE_HKCU_KEY As String = "Software\Brinonex Group\RONIN"

    Public Sub New()
        ' CreateSubKey returns a writable key, which the groups' SetValue calls need; if it fails,
        ' construction throws.
        m_baseKey = Registry.CurrentUser.CreateSubKey(BASE_HKCU_KEY)
        m_window = New CWindowOptions(m_baseKey)
        m_proxy = New CProxyOptions(m_baseKey)
        m_startup = New CStartupOptions(m_baseKey)
        m_print = New CPrintOptions(m_baseKey)
        m_finder = New CFinderOptions(m_baseKey)
        m_reslist = New CResListOptions(m_baseKey)
    End Sub

    Public ReadOnly Property CardFinder() As CFinderOptions
        Get
            Return m_finder
        End Get
    End Property
    Public ReadOnly Property Print() As CPrintOptions
        Get
            Return m_print
        End Get
    End Property
    Public ReadOnly Property Proxy() As CProxyOptions
        Get
            Return m_proxy
        End Get
    End Property
    Public ReadOnly Property RestrictionList() As CResListOptions
        Get
            Return m_reslist
        End Get
    End Property
    Public ReadOnly Property Startup() As CStartupOptions
        Get
            Return m_startup
        End Get
    End Property
    Public ReadOnly Property Window() As CWindowOptions
        Get
            Return m_window
        End Get
    End Property

    ''' <summary>
    ''' Stays open for the object's lifetime, since each group holds this same key.
    ''' </summary>
    Private m_baseKey As RegistryKey
    Private m_window As CWindowOptions
    Private m_proxy As CProxyOptions
    Private m_startup As CStartupOptions
    Private m_print As CPrintOptions
    Private m_finder As CFinderOptions
    Private m_reslist As CResListOptions
End Class
