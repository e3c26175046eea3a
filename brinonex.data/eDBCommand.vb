Imports Mono.Data.Sqlite

''' <summary>
''' An SQL command on an eDBConnection. Parameter values are read when the command runs, so a
''' parameter can be changed and the command run again.
''' </summary>
Public Class eDBCommand
    Implements IDisposable

    Private m_sql As String
    Private m_conn As eDBConnection
    Private m_params As New List(Of eDBParameter)()
    Private m_cmd As SqliteCommand              'made at the first run

    Public Sub New(ByVal sql As String, ByVal conn As eDBConnection)
        m_sql = sql
        m_conn = conn
    End Sub

    Public ReadOnly Property Parameters() As List(Of eDBParameter)
        Get
            Return m_params
        End Get
    End Property

    Public Function ExecuteNonQuery() As Integer
        Return Prepare().ExecuteNonQuery()
    End Function

    Public Function ExecuteScalar() As Object
        Return Prepare().ExecuteScalar()
    End Function

    Public Function ExecuteReader(ByVal behavior As CommandBehavior) As IDataReader
        Return Prepare().ExecuteReader(behavior)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not IsNothing(m_cmd) Then m_cmd.Dispose()
    End Sub

    ' Returns the SQLite command with the parameters' current values
    Private Function Prepare() As SqliteCommand
        If IsNothing(m_cmd) Then m_cmd = New SqliteCommand(m_sql, m_conn.Connection)

        m_cmd.Parameters.Clear()
        For Each p As eDBParameter In m_params
            Dim param As New SqliteParameter(p.Name, p.DbType)
            param.Value = p.Value
            m_cmd.Parameters.Add(param)
        Next
        Return m_cmd
    End Function
End Class

''' <summary>
''' A named, typed parameter of an eDBCommand.
''' </summary>
Public Class eDBParameter
    Private m_name As String
    Private m_type As DbType
    Private m_value As Object

    Public Sub New(ByVal name As String, ByVal type As DbType)
        m_name = name
        m_type = type
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property DbType() As DbType
        Get
            Return m_type
        End Get
    End Property

    Public Property Value() As Object
        Get
            Return m_value
        End Get
        Set(ByVal value As Object)
            m_value = value
        End Set
    End Property
End Class
