Imports Mono.Data.Sqlite

''' <summary>
''' A connection to an SQLite data file, a thin layer over Mono.Data.Sqlite.
''' </summary>
Public Class eDBConnection
    Private m_conn As SqliteConnection          'the SQLite connection this wraps
    Private m_path As String                    'the data file
    Private m_create As Boolean                 'flags that Open starts a new file
    Private m_openError As Exception            'why Open failed, raised at the first command

    ''' <summary>
    ''' Takes "Data Source=path" with the optional keys New (start a new file) and UTF8Encoding
    ''' (UTF-8 is SQLite's default). Guids are stored as text.
    ''' </summary>
    Public Sub New(ByVal connString As String)
        Dim builder As New Common.DbConnectionStringBuilder()
        builder.ConnectionString = connString
        m_path = CType(builder("Data Source"), String)
        m_create = builder.ContainsKey("New") AndAlso CType(builder("New"), String).ToLower() = "true"

        m_conn = New SqliteConnection("Data Source=" & m_path & ";BinaryGUID=False")
    End Sub

    ''' <summary>
    ''' Opens the data file, creating it if need be. A file that is not an SQLite data file fails
    ''' at the first command on this connection, so that callers can recreate it.
    ''' </summary>
    Public Sub Open()
        If m_create AndAlso IO.File.Exists(m_path) Then IO.File.Delete(m_path)

        m_openError = Nothing
        Try
            m_conn.Open()
        Catch ex As SqliteException
            m_openError = ex
        End Try
    End Sub

    Public Sub Close()
        m_conn.Close()
    End Sub

    Public Function BeginTransaction() As IDbTransaction
        Return Connection.BeginTransaction()
    End Function

    ''' <summary>
    ''' Rebuilds the data file to reclaim unused space.
    ''' </summary>
    Public Sub Vacuum()
        Dim cmd As New eDBCommand("VACUUM", Me)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' The open SQLite connection; throws why Open failed.
    ''' </summary>
    Friend ReadOnly Property Connection() As SqliteConnection
        Get
            If Not IsNothing(m_openError) Then Throw m_openError
            Return m_conn
        End Get
    End Property
End Class
