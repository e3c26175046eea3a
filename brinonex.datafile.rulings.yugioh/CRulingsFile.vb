Imports System.Text
Imports brinonex.data
Imports System.IO


  ''' <summary>
  ''' Contains methods for opening and creating Rulings datafiles.
  ''' </summary>
Public Class CRulingsFile

#Region "Private Constants"

      Private Const CREATE_CONNECTSTRING As String = "Data Source={0};New=True;UTF8Encoding=True"
      Private Const OPEN_CONNECTSTRING As String = "Data Source={0};UTF8Encoding=True"

#End Region

#Region "Public Methods"

      ''' <summary>
      ''' Creates <c>CRulings</c> object to represent a new Rulings datafile.
      ''' </summary>
      ''' <param name="path">Path for new datafile.</param>
      Public Shared Function CreateNew(ByVal path As String) As CRulings
          Dim strConnect As String = String.Format(CREATE_CONNECTSTRING, path)
          Dim db As New eDBConnection(strConnect)

          db.Open()
          Try
              InitializeDataFile(db)
          Catch
              db.Close()
              Throw
          End Try
          Return New CRulings(db)
      End Function

      ''' <summary>
      ''' Opens a datafile.  If the file is not a valid Rulings datafile
      ''' a new datafile is created in its place. If the <c>create</c> flag
      ''' is <c>True</c> then the file will be created if it doesn't exist and
      ''' a datafile will be created in that location.
      ''' </summary>
      Public Shared Function Open(ByVal path As String, _
          Optional ByVal create As Boolean = False) As CRulings

          If (create) AndAlso (Not File.Exists(path)) Then
              Return CreateNew(path)
          End If

          Dim strConnect As String = String.Format(OPEN_CONNECTSTRING, path)
          Dim db As New eDBConnection(strConnect)

          db.Open()

          Try
              Return New CRulings(db)

          Catch
          End Try

          ' Invalid file, create and reset the file and try to open it again
          db.Close()
          Return CreateNew(path)
      End Function

#End Region

#Region "Private Methods"

      ' Sets a new rulings datafile
      Private Shared Sub InitializeDataFile(ByVal conn As eDBConnection)
          Dim sql As New System.Text.StringBuilder()

          sql.Append("CREATE TABLE version(ver numeric not null); ")
          sql.Append("CREATE TABLE stamp(lastUpdate numeric not null); ")
          sql.Append("CREATE TABLE access(lastAccess numeric not null); ")

          ' Create a rulings table with no unique indexes.
          ' This is by design because this datafile can contain
          ' duplicate entries for both columns.
          sql.Append("CREATE TABLE rulings(cardid varchar not null,")
          sql.Append("ruling blob not null);")
          sql.Append("INSERT INTO version VALUES(1.0); ")
          sql.Append("INSERT INTO stamp VALUES(" & DateTime.Now.ToFileTimeUtc.ToString & "); ")
          sql.Append("INSERT INTO access VALUES(" & DateTime.Now.ToFileTimeUtc.ToString & "); ")

          Dim cmd As New eDBCommand(sql.ToString, conn)
          Dim tx As IDbTransaction

          tx = conn.BeginTransaction

          Try
              cmd.ExecuteNonQuery()
              tx.Commit()

          Catch ex As Exception
              tx.Rollback()
              Throw ex
          Finally
              cmd.Dispose()
          End Try
      End Sub

#End Region

End Class
