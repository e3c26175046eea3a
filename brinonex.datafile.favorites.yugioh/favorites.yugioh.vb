Imports brinonex.data

''' <summary>
''' Implements user defined folders that can contain references to one or more Yu-Gi-Oh! cards
''' </summary>
Public Class CFavoritesFolder : Implements IComparable, IEnumerable
    ''' <summary>
    ''' These callbacks let CFavorites keep its default name and sort order in step with changes
    ''' made through a folder.
    ''' </summary>
    Friend Delegate Sub FolderRenamed(ByVal oldName As String, ByVal newName As String)
    Friend Delegate Sub FolderSetDefault(ByVal name As String)
    'folder names must be unique, and the number of folders must be 1 or larger
    Private m_conn As eDBConnection                                 'connection that contains the favorites
    Private m_name As String                                        'name of the folder
    Private m_cards As New ArrayList()                              'contains the ids of all cards in this folder
    Private m_default As Boolean = False                            'flags whether this is the default folder
    Private m_onRename As FolderRenamed                             'this is called when this folder is renamed
    Private m_onSetDefault As FolderSetDefault                      'this is called when this folder is set as the default
    Private Shared s_objName As String

    Shared Sub New()
        s_objName = GetType(CFavoritesFolder).FullName
    End Sub

    Friend Sub New(ByVal conn As eDBConnection, _
                   ByVal name As String, _
                   ByVal isDefault As Boolean, _
                   Optional ByVal onRename As FolderRenamed = Nothing, _
                   Optional ByVal onDefaulted As FolderSetDefault = Nothing)
        m_conn = conn
        m_name = name
        m_default = isDefault
        m_onRename = onRename
        m_onSetDefault = onDefaulted
        ' Each folder loads its card ids from the database as soon as it is built.
        Me.Refresh()
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If TypeOf obj Is String Then
            ' Comparison ignores case, so "my favorites" finds "My Favorites"; sorting and every
            ' BinarySearch on the folder list rely on this ordering.
            Return String.Compare(m_name, CType(obj, String), True)
        ElseIf TypeOf obj Is CFavoritesFolder Then
            Return String.Compare(m_name, CType(obj, CFavoritesFolder).m_name, True)
        Else
            ' Sorting or searching a list that holds any other type throws here.
            Throw New ArgumentException("Invalid comparison type")
        End If
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return m_cards.GetEnumerator()
    End Function

    ''' <summary>
    ''' Adds a card to this foldr
    ''' </summary>
    Public Sub Add(ByVal cardid As Guid)
        ' Skipping known cards avoids a primary key violation on (folderName, cardid).
        If (m_cards.Contains(cardid)) Then Return

        Dim sql As String
        Dim cmd As eDBCommand
        Dim pName As New eDBParameter("@NAME", DbType.String)
        Dim pCard As New eDBParameter("@CARDID", DbType.Guid)

        pName.Value = m_name
        pCard.Value = cardid

        'add the card
        sql = "INSERT INTO CARDS VALUES(@NAME, @CARDID)"
        cmd = New eDBCommand(sql, m_conn)
        cmd.Parameters.Add(pName)
        cmd.Parameters.Add(pCard)

        cmd.ExecuteNonQuery()
        cmd.Dispose()

        'refresh internal list
        m_cards.Add(cardid)
    End Sub

    ''' <summary>
    ''' removes all cards from this folder
    ''' </summary>
    Public Sub Clear()
        ' Only card rows are removed; the folder row stays.
        Dim sql As String
        Dim cmd As eDBCommand
        Dim pName As New eDBParameter("@NAME", DbType.String)
        pName.Value = m_name

        'remove all cards
        sql = "DELETE FROM CARDS WHERE FOLDERNAME = @NAME"
        cmd = New eDBCommand(sql, m_conn)
        cmd.Parameters.Add(pName)

        cmd.ExecuteNonQuery()
        cmd.Dispose()

        m_cards.Clear()
    End Sub

    ''' <summary>
    ''' Returns true if the folder contains the specified card
    ''' </summary>
    Public Function Contains(ByVal cardid As Guid) As Boolean
        Return m_cards.Contains(cardid)
    End Function

    ''' <summary>
    ''' Retrieves the list of cards from the database
    ''' </summary>
    Public Sub Refresh()
        m_cards.Clear()

        Dim sql As String
        Dim cmd As eDBCommand
        Dim pName As New eDBParameter("@NAME", DbType.String)
        pName.Value = m_name

        'retrieve all cards
        Dim reader As IDataReader
        sql = "SELECT CARDID FROM CARDS WHERE FOLDERNAME = @NAME"
        cmd = New eDBCommand(sql, m_conn)
        cmd.Parameters.Add(pName)

        reader = cmd.ExecuteReader(CommandBehavior.Default)
        While (reader.Read())
            ' CARDID is a varchar column, so the value comes back as a string and is parsed into a
            ' Guid; text that is not a Guid throws here.
            m_cards.Add(New Guid(CType(reader("CARDID"), String)))
        End While
        reader.Close()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Removes the card from this folder
    ''' </summary>
    Public Sub Remove(ByVal cardid As Guid)
        If (Not m_cards.Contains(cardid)) Then Return

        Dim sql As String
        Dim cmd As eDBCommand
        Dim pName As New eDBParameter("@NAME", DbType.String)
        Dim pCard As New eDBParameter("@CARDID", DbType.Guid)

        pName.Value = m_name
        pCard.Value = cardid

        'delete the card
        sql = "DELETE FROM CARDS WHERE FOLDERNAME = @NAME AND CARDID = @CARDID"
        cmd = New eDBCommand(sql, m_conn)
        cmd.Parameters.Add(pName)
        cmd.Parameters.Add(pCard)

        cmd.ExecuteNonQuery()
        cmd.Dispose()

        m_cards.Remove(cardid)
    End Sub

    ''' <summary>
    ''' Renames this folder
    ''' </summary>
    Public Sub Rename(ByVal newName As String)
        ' Nothing and empty names are rejected here; uniqueness is left to the folders primary
        ' key.
        If (IsNothing(newName) OrElse _
            newName.Length = 0) Then Throw New ArgumentException("Invalid folder name")

        Dim sql As String
        Dim cmd As eDBCommand
        Dim pName As New eDBParameter("@NAME", DbType.String)
        Dim pNewName As New eDBParameter("@NEWNAME", DbType.String)
        Dim oldName As String

        pName.Value = m_name
        pNewName.Value = newName

        'update with a new name - triggers properly update the cards table
        sql = "UPDATE FOLDERS SET FOLDERNAME = @NEWNAME WHERE FOLDERNAME = @NAME"
        cmd = New eDBCommand(sql, m_conn)
        cmd.Parameters.Add(pName)
        cmd.Parameters.Add(pNewName)

        cmd.ExecuteNonQuery()
        cmd.Dispose()

        'notification
        oldName = m_name
        ' The name changes only after the database update succeeds, so if the update throws, this
        ' object and the parent list keep the old name.
        m_name = newName

        If Not IsNothing(m_onRename) Then
            m_onRename.Invoke(oldName, newName)
        End If
    End Sub

    ''' <summary>
    ''' Sets this as the default folder
    ''' </summary>
    Public Sub SetDefault()
        ' Returns early when already default, so the parent callback does not run again.
        If (m_default) Then Return

        Dim sql As String
        Dim cmd As eDBCommand
        Dim pName As New eDBParameter("@NAME", DbType.String)

        pName.Value = m_name

        'update to be the default
        sql = "UPDATE FOLDERS SET ISDEFAULT = 0;"
        sql += "UPDATE FOLDERS SET ISDEFAULT = 1 WHERE FOLDERNAME = @NAME"
        cmd = New eDBCommand(sql, m_conn)
        cmd.Parameters.Add(pName)

        'since we could potentially have several commands that need updating, do this in a transaction
        Dim tran As IDbTransaction = m_conn.BeginTransaction()

        cmd.ExecuteNonQuery()
        tran.Commit()
        cmd.Dispose()

        m_default = True

        'notify
        If Not IsNothing(m_onSetDefault) Then
            ' The parent clears the in-memory flag of every other folder; the database flags were
            ' already reset above.
            m_onSetDefault.Invoke(m_name)
        End If
    End Sub

    ''' <summary>
    ''' Returns the number of cards in this folder
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return m_cards.Count
        End Get
    End Property

    ''' <summary>
    ''' Indicates if this is the default folder
    ''' </summary>
    Public ReadOnly Property [Default]() As Boolean
        Get
            Return m_default
        End Get
    End Property

    ''' <summary>
    ''' Allows the CFavorites object to update this
    ''' </summary>
    Friend WriteOnly Property _Default() As Boolean
        Set(ByVal Value As Boolean)
            ' Changes only the in-memory flag and writes nothing to the database.
            m_default = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets the name of this folder
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property
End Class

''' <summary>
''' Utility class used to create a favorites data file
''' </summary>
Public Class CFavoritesFile
    Private Const CREATE_CONNECTSTRING As String = "Data Source={0};New=True;UTF8Encoding=True"
    Private Const OPEN_CONNECTSTRING As String = "Data Source={0};UTF8Encoding=True"
    Private Const DEFAULT_FOLDERNAME As String = "My Favorites"

    ''' <summary>
    ''' Creates a new favorites file
    ''' </summary>
    Shared Function CreateNew(ByVal path As String) As CFavorites
        Dim connString As String = String.Format(CREATE_CONNECTSTRING, path)
        Dim conn As New eDBConnection(connString)

        'create the file and bootstrap it
        conn.Open()
        InitializeDataFile(conn)

        Return New CFavorites(conn)
    End Function

    ''' <summary>
    ''' Opens a favorites file
    ''' </summary>
    Shared Function Open(ByVal path As String, Optional ByVal create As Boolean = False) As CFavorites
        'if we're supposed to create, and the file doesnt exist, then create it
        If (create AndAlso Not IO.File.Exists(path)) Then Return CreateNew(path)

        Dim connString As String = String.Format(OPEN_CONNECTSTRING, path)
        Dim conn As New eDBConnection(connString)

        'open the connection - this will throw if the supplied path is invalid
        conn.Open()

        'CFavorites will validate the file, the common reasons for throwing are missing tables and a zero-byte file
        'if the file is zero bytes, open we will already have created the folder we pass it. I file is missing tables
        'we will throw, and return a new file
        Try
            ' Any exception from the constructor, including missing tables or zero folders, leads
            ' to CreateNew on the same path.
            Return New CFavorites(conn)
            'if this fails, just recreate the file
        Catch
            conn.Close()
            ' The connection is closed before CreateNew opens its own connection to the same path.
            Return CreateNew(path)
        End Try

    End Function

    ''' <summary>
    ''' creates the structures required to initialize a new YDF file
    ''' </summary>
    Private Shared Sub InitializeDataFile(ByVal conn As eDBConnection)
        Dim sql As New Text.StringBuilder()
        Dim cmd As eDBCommand

        'create the tables and triggers
        sql.Append("CREATE TABLE version(ver numeric not null);")
        sql.Append("CREATE TABLE folders(folderName varchar primary key not null,")
        sql.Append("isDefault bit not null);")
        sql.Append("CREATE TABLE cards(folderName varchar, cardid varchar, ")
        sql.Append("CONSTRAINT pk_cards PRIMARY KEY(folderName, cardid));")
        sql.Append("CREATE TRIGGER folders_after_delete AFTER DELETE ON folders ")
        sql.Append("BEGIN ")
        sql.Append("DELETE FROM cards WHERE folderName = old.folderName;")
        sql.Append("END;")
        ' Fires on every update of folders, including ISDEFAULT changes; when the name is
        ' unchanged the inner update writes cards back to the same name.
        sql.Append("CREATE TRIGGER folders_after_update AFTER UPDATE ON folders ")
        sql.Append("BEGIN ")
        sql.Append("UPDATE cards SET folderName = new.folderName where folderName = old.folderName;")
        sql.Append("END;")
        sql.Append("INSERT INTO version VALUES(0.6);")
        ' This folder lets a new file pass the CFavorites check that at least one folder exists.
        sql.Append("INSERT INTO folders VALUES('" & DEFAULT_FOLDERNAME & "', 1);")

        'execute the commands in a transaction
        cmd = New eDBCommand(sql.ToString(), conn)
        ' If any statement fails, rollback leaves no partial schema and the exception is rethrown
        ' to the caller.
        Dim tran As IDbTransaction = conn.BeginTransaction()
        Try
            cmd.ExecuteNonQuery()
            tran.Commit()
        Catch ex As Exception
            tran.Rollback()
            Throw ex
        End Try
        cmd.Dispose()
    End Sub
End Class

''' <summary>
''' Implementaiton of an eYgo favorites file
''' </summary>
Public Class CFavorites : Implements IDisposable, IEnumerable
    Private m_disposed As Boolean = False       'flags if we've been disposed of
    Private m_conn As eDBConnection             'connection to the data file
    Private m_folders As ArrayList              'contains all the folders
    Private m_default As String                 'indicates which folder is the default name
    Private Shared s_objName As String

    Shared Sub New()
        s_objName = GetType(CFavorites).FullName
    End Sub

    ''' <summary>
    ''' base constructor
    ''' </summary>
    Friend Sub New(ByVal conn As eDBConnection)
        m_folders = New ArrayList()

        m_conn = conn

        ' Refresh throws if the tables are missing; that, or the zero-folder check below, makes
        ' Open recreate the file.
        Me.Refresh()

        'if we have no folders, then this is a corrupt file. handle it as an error
        If (m_folders.Count = 0) Then Throw New Exception("The Favorites data file is corrupt.")
    End Sub


    ''' <summary>
    ''' Releases resources and performs cleanup
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' A second Dispose throws instead of being ignored.
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        'clear the list
        m_folders.Clear()

        'close the connection
        If Not IsNothing(m_conn) Then
            ' Vacuum runs before Close, while the connection is still open.
            m_conn.Vacuum() 'database maintenance
            m_conn.Close()
        End If

        m_disposed = True
    End Sub

    ''' <summary>
    ''' Returns an object that can enumerate over the folders
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        Return m_folders.GetEnumerator()
    End Function

    ''' <summary>
    ''' Adds a folder to the FavoritesFile
    ''' </summary>
    Public Function Add(ByVal name As String) As CFavoritesFolder
        If (m_disposed) Then Throw New ObjectDisposedException(s_objName)

        Dim sql As String
        Dim cmd As eDBCommand
        Dim pName As New eDBParameter("@NAME", DbType.String)
        Dim folder As CFavoritesFolder

        'if the folder already exists, then return the existing folder
        Dim i As Integer = m_folders.BinarySearch(name)
        If (i >= 0) Then
            Return CType(m_folders(i), CFavoritesFolder)
        End If

        pName.Value = name

        'insert the folder into the database
        sql = "INSERT INTO FOLDERS VALUES(@NAME, 0)"
        cmd = New eDBCommand(sql, m_conn)
        cmd.Parameters.Add(pName)

        cmd.ExecuteNonQuery()
        cmd.Dispose()

        'create a new folder object and update our list

        folder = New CFavoritesFolder(m_conn, name, False, AddressOf OnFolderRenamed, AddressOf OnFolderDefaulted)
        ' BinarySearch returned the bitwise complement of the insertion point, so Not i restores
        ' it and the list stays sorted; for example -3 becomes index 2.
        m_folders.Insert(Not i, folder)

        Return folder
    End Function

    ''' <summary>
    ''' Returns true if a folder called 'name' exists, else it returns false
    ''' </summary>
    Public Function Contains(ByVal name As String) As Boolean
        Return (m_folders.BinarySearch(name) >= 0)
    End Function

    ''' <summary>
    ''' Refreshes the list of folders known to this file
    ''' </summary>
    Public Sub Refresh()
        m_folders.Clear()

        Dim sql As String = "SELECT FOLDERNAME, ISDEFAULT FROM FOLDERS"
        Dim cmd As New eDBCommand(sql, m_conn)
        Dim isdefault As Boolean, fname As String
        Dim reader As IDataReader = cmd.ExecuteReader(CommandBehavior.Default)

        'create all folder objects
        While (reader.Read())
            fname = CType(reader("FOLDERNAME"), String)
            isdefault = CType(reader("ISDEFAULT"), Boolean)

            m_folders.Add(New CFavoritesFolder(m_conn, fname, isdefault, AddressOf OnFolderRenamed, AddressOf OnFolderDefaulted))

            'if this is the default folder, then update
            If (isdefault) Then
                m_default = fname
            End If
        End While

        reader.Close()
        cmd.Dispose()

        'now sort everything
        m_folders.Sort()
    End Sub

    ''' <summary>
    ''' Removes the folder named 'name' from the favorites file
    ''' </summary>
    Public Sub Remove(ByVal name As String)
        'we must always have at least one folder
        If (m_folders.Count = 1) Then Throw New Exception("There must always be at least one folder")

        'remove from the folder list. the trigger will be in charge of removing everything
        'belonging to this folder from the database
        Dim index As Integer = m_folders.BinarySearch(name)
        ' An unknown name is ignored, but only after the single-folder check, so with one folder
        ' any name throws.
        If (index < 0) Then Return

        'do the deletion
        Dim sql As String = "DELETE FROM FOLDERS WHERE FOLDERNAME = @NAME"
        Dim cmd As New eDBCommand(sql, m_conn)
        Dim pName As New eDBParameter("@NAME", DbType.String)
        Dim wasDefault As Boolean = False
        ' The stored name: the search above ignores case, the DELETE does not.
        pName.Value = CType(m_folders(index), CFavoritesFolder).Name
        cmd.Parameters.Add(pName)

        ' The folders_after_delete trigger deletes this folder's card rows.
        cmd.ExecuteNonQuery()
        cmd.Dispose()

        'update the folders - and need to pick a new default
        wasDefault = CType(m_folders(index), CFavoritesFolder).Default
        m_folders.RemoveAt(index)
        If (wasDefault) Then
            ' The count check at the top ensures at least two folders before removal, so index 0
            ' exists here.
            CType(m_folders(0), CFavoritesFolder).SetDefault()
        End If
    End Sub

    ''' <summary>
    ''' Returns the number of folders 
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return m_folders.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the name of the default folder
    ''' </summary>
    Public ReadOnly Property [Default]() As String
        Get
            Return m_default
        End Get
    End Property

    ''' <summary>
    ''' Returns the folder named 'name' - if it does not exist, returns nothing
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal name As String) As CFavoritesFolder
        Get
            Dim i As Integer = m_folders.BinarySearch(name)
            ' A missing name gives Nothing instead of an exception.
            If (i < 0) Then Return Nothing
            Return CType(m_folders(i), CFavoritesFolder)
        End Get
    End Property

    ''' <summary>
    ''' Called when the specified folder is set as the default
    ''' </summary>
    Private Sub OnFolderDefaulted(ByVal name As String)
        'update our default, then set everyone elses to be false
        m_default = name
        Dim f As CFavoritesFolder
        For Each f In m_folders
            ' This comparison is case-sensitive, unlike CompareTo.
            If (String.Compare(f.Name, m_default) <> 0) Then
                f._Default = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called when a folder is renamed
    ''' </summary>
    Private Sub OnFolderRenamed(ByVal oldName As String, ByVal newName As String)
        'update the default folder - and the sort, we've changed the order
        '(at the moment, we can only rename one folder at a time
        If (String.Compare(m_default, oldName) = 0) Then
            m_default = newName
        End If
        ' A new name can move the folder's position, and BinarySearch in Add, Contains, Remove and
        ' Item gives wrong answers on an unsorted list.
        m_folders.Sort()
    End Sub

End Class
