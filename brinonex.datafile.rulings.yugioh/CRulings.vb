Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Web.Security
Imports brinonex.data

Public Class CRulings
    Implements IDisposable

#Region "Public Events"

    ''' <summary>
    ''' Fired when the Rulings datafile has expired.
    ''' </summary>
    ''' <remarks>All entries in the datafile will be purged because
    ''' the datafile has expired.</remarks>
    Public Event RulingsExpired()

    ''' <summary>
    ''' Fired when the program detects the user has tampered with the
    ''' time.
    ''' </summary>
    ''' <remarks>This event should be caught and handled by the 
    ''' proper UI to alert the user in a properly customized manner.
    ''' Tampering is detected when an application attempts to access the
    ''' Rulings information and the system's clock has been changed
    ''' to a earlier time.</remarks>
    Public Event TimeTampered()

#End Region

#Region "Private Constants"

    ' Encryption keys
    Private Const ERAK As String = "KEY-PASSPHRASE-PLACEHOLDER"
    Private Const ERAV As String = "IV-PASSPHRASE-PLACEHOLDER"

#End Region

#Region "Private Fields"

    Private m_disposed As Boolean = False
    Private m_conn As eDBConnection

#End Region

#Region "Private Properties/Variables"

    Private Shared s_objName As String = GetType(CRulings).FullName
    ' A transform carries state from one use to the next, so each call makes its own from these
    Private Shared s_des As New DESCryptoServiceProvider
    Private Shared s_key() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}
    Private Shared s_vector() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}

#End Region

#Region "Constructors - Destructors"

    Shared Sub New()
        GenerateEncryptionData(s_key, ERAK)
        GenerateEncryptionData(s_vector, ERAV)
    End Sub

    Friend Sub New(ByVal conn As eDBConnection)
        m_conn = conn
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Closes the connection to the Rulings datafile.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        If Not IsNothing(m_conn) Then
            m_conn.Vacuum()
            m_conn.Close()
        End If

        m_disposed = True
    End Sub

    ''' <summary>
    ''' Clears the Rulings datafile.
    ''' </summary>
    Public Sub Clear()
        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        Dim sql As String = "DELETE FROM RULINGS"

        Dim cmd As New eDBCommand(sql, m_conn)

        cmd.ExecuteNonQuery()

        SetLastAccess()
    End Sub

    ''' <summary>
    ''' Get an exhaustive collection of all rulings for a card.
    ''' </summary>
    Public Function GetRulings(ByVal cardid As Guid) As ArrayList
        Dim alRulings As New ArrayList()

        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        ' Generally, if the datafile is empty only return here.
        If Empty Then Return alRulings

        ' If the datafile has expired purge all entries then return
        ' to the calling program.
        If Expired Then
            Clear()
            RaiseEvent RulingsExpired()
            Return alRulings
        End If

        ' If the time has been tampered, clean up and fire event
        If IsTimeTampered() Then
            Clear()
            RaiseEvent TimeTampered()
            Return alRulings
        End If

        ' At this point, we have a valid datafile to search so update
        ' the timestamp to prevent the file from expiring in the middle
        ' of a lookup while we update the actual last access time.
        SetLastAccess()

        Dim param As New eDBParameter("@CARDID", DbType.Guid)
        param.Value = cardid

        Dim sql As String = "SELECT RULING FROM RULINGS WHERE CARDID = @CARDID"
        Dim cmd As New eDBCommand(sql, m_conn)
        cmd.Parameters.Add(param)

        Dim rdr As IDataReader = cmd.ExecuteReader(CommandBehavior.Default)

        Try
            While rdr.Read
                alRulings.Add(DecryptString(CType(rdr.Item("RULING"), Byte())))
            End While

        Finally
            rdr.Close()
        End Try

        Return alRulings
    End Function

    ''' <summary>
    ''' Set the rulings for a particular card to the specified
    ''' collection.  Any existing rulings are purged from the datafile.
    ''' </summary>
    Public Sub SetRulings(ByVal cardid As Guid, ByVal rulings As ArrayList)
        If m_disposed Then Throw New ObjectDisposedException(s_objName)

        Dim paramGuid As New eDBParameter("@CARDID", DbType.Guid)
        Dim cmd As eDBCommand
        Dim paramRuling As New eDBParameter("@RULING", DbType.Binary)
        Dim tx As IDbTransaction
        Dim sql As String
        Dim rule As String

        paramGuid.Value = cardid

        tx = m_conn.BeginTransaction()

        Try
            ' Remove all existing rulings
            sql = "DELETE FROM RULINGS WHERE CARDID = @CARDID"

            cmd = New eDBCommand(sql, m_conn)
            cmd.Parameters.Add(paramGuid)
            cmd.ExecuteNonQuery()

            ' Insert the new rulings
            sql = "INSERT INTO RULINGS VALUES(@CARDID, @RULING)"

            cmd = New eDBCommand(sql, m_conn)
            cmd.Parameters.Add(paramGuid)
            cmd.Parameters.Add(paramRuling)

            ' Assign the new rulings to the datafile
            For Each rule In rulings
                paramRuling.Value = EncryptString(rule)
                cmd.ExecuteNonQuery()
            Next

            tx.Commit()

        Catch ex As Exception
            tx.Rollback()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Gets a flag that determines if there are no rulings
    ''' entries in the datafile.
    ''' </summary>
    ''' <value><c>True</c> if there are no rulings in the datafile.</value>
    Public ReadOnly Property Empty() As Boolean
        Get
            If m_disposed Then Throw New ObjectDisposedException(s_objName)
            Return IsDatafileEmpty()
        End Get
    End Property

    ''' <summary>
    ''' Gets a flag that determines if the rulings datafile has expired.
    ''' </summary>
    ''' <value><c>True</c> if the datafile has expired.</value>
    Public ReadOnly Property Expired() As Boolean
        Get
            If m_disposed Then Throw New ObjectDisposedException(s_objName)
            Return (DateTime.Now.CompareTo(Expires) > 0)
        End Get
    End Property

    ''' <summary>
    ''' Gets the expiration <c>DateTime</c> that the data in this 
    ''' datafile is stale.  The data should be updated in the datafile 
    ''' before this happens.
    ''' </summary>
    Public ReadOnly Property Expires() As DateTime
        Get
            Return GetTimestamp.AddDays(5)
        End Get
    End Property

    ''' <summary>
    ''' Get the rulings for the specified card.
    ''' </summary>
    Public Default ReadOnly Property Rulings(ByVal cardid As Guid) _
        As ArrayList

        Get
            If m_disposed Then Throw New ObjectDisposedException(s_objName)
            Return GetRulings(cardid)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the last known <c>DateTime</c> the data in
    ''' this datafile was updated.
    ''' </summary>
    Public Property Timestamp() As DateTime
        Get
            If m_disposed Then Throw New ObjectDisposedException(s_objName)
            Return GetTimestamp()
        End Get
        Set(ByVal Value As DateTime)
            If m_disposed Then Throw New ObjectDisposedException(s_objName)
            SetTimestamp(Value)
        End Set
    End Property

#End Region

#Region "Private Methods"

    ' Decrypt the contents of the specified byte array
    Private Shared Function DecryptString(ByVal rg As Byte()) As String
        Dim ms As New MemoryStream
        Dim stream As New CryptoStream(ms, s_des.CreateDecryptor(s_key, s_vector), _
            CryptoStreamMode.Write)

        stream.Write(rg, 0, rg.Length)
        stream.FlushFinalBlock()
        stream.Close()

        Return Encoding.UTF8.GetString(ms.ToArray)
    End Function

    ' Encrypt the contents of the string
    Private Shared Function EncryptString(ByVal str As String) As Byte()
        Dim ms As New MemoryStream
        Dim data() As Byte = Encoding.UTF8.GetBytes(str)
        Dim stream As New CryptoStream(ms, s_des.CreateEncryptor(s_key, s_vector), _
            CryptoStreamMode.Write)

        stream.Write(data, 0, data.Length)
        stream.FlushFinalBlock()
        stream.Close()

        Return ms.ToArray
    End Function

    ' Method that populates specified encryption key with bytes relative
    ' to specified string.
    Private Shared Sub GenerateEncryptionData(ByRef p_es As Byte(), ByVal _
        pstr_es As String)

        Dim index As Integer = 0
        Dim i As Integer
        Dim str_retval As String
        Dim ch As String
        Dim j As Integer

        str_retval = Web.Security.FormsAuthentication _
            .HashPasswordForStoringInConfigFile(pstr_es, "md5")

        For i = 1 To 32 Step 4
            ch = Mid(str_retval, i, 2)

            For j = 0 To 255
                If (Hex(j) = ch) Then
                    p_es(index) = CType(j, Byte)
                    Exit For
                End If
            Next

            index += 1
        Next
    End Sub

    ''' <summary>
    ''' Gets the last valid timestamp value from the datafile.
    ''' </summary>
    Private Function GetTimestamp() As DateTime
        Dim cmd As New eDBCommand("SELECT LASTUPDATE FROM STAMP", m_conn)
        Dim ts As DateTime

        Try
            ts = DateTime.FromFileTime(CType(cmd.ExecuteScalar(), Long))

            Return ts

        Catch
            Return DateTime.FromFileTime(0)
        End Try
    End Function

    ' Determines if the datafile actually contains entries
    Private Function IsDatafileEmpty() As Boolean
        Dim cmd As New eDBCommand("SELECT COUNT(*) FROM RULINGS", _
            m_conn)

        Try
            Dim count As Integer
            count = CType(cmd.ExecuteScalar(), Integer)

            If count = 0 Then Return True
            Return False

        Catch
            Return False
        End Try
    End Function

    ' Accomplishes a 2 phase check to see if the user is trying to 
    ' cheat us by sliding the date back upto a couple of days before running a
    ' program to receive an updated copy of the Rulings file.  Not exact
    ' but good enough for our use.  Unfortunately, the clock can be reset
    ' ahead and this method will not be able to detect that.  In all reality
    ' the PAC data file should have taken care of that when the updated
    ' stamp is added to the file.
    Private Function IsTimeTampered() As Boolean
        Dim cmd As eDBCommand
        Dim tsAccess As DateTime
        Dim tsStamp As DateTime

        ' Get the last access timestamp
        cmd = New eDBCommand("SELECT LASTACCESS FROM ACCESS", m_conn)

        Try
            ' If the last access lies 6 hours or more ahead of now,
            ' the date was set back and we have a tampering situation
            tsAccess = DateTime.FromFileTime(CType(cmd.ExecuteScalar, _
                Long))
            tsStamp = DateTime.Now.AddHours(6)

            If (tsStamp.CompareTo(tsAccess) <= 0) Then Return True

            ' Check the last updated timestamp, if the user set the
            ' date back more than 6 hours then we have tampering
            tsStamp = DateTime.Now()

            If (tsStamp.AddHours(6).CompareTo(GetTimestamp) <= 0) Then
                Return True
            End If

            Return False

        Catch
            Return False
        End Try
    End Function


    ' Set last access time to current date/time.  This allows
    ' the routine (hopefully) to detect if the user is running the 
    ' app repeatedly to dodge expirations.
    Private Sub SetLastAccess()
        Dim paramDT As New eDBParameter("@DT", DbType.Int64)
        Dim cmd As eDBCommand

        paramDT.Value = DateTime.Now.ToFileTime()
        cmd = New eDBCommand("UPDATE ACCESS SET LASTACCESS = @DT", _
            m_conn)

        cmd.Parameters.Add(paramDT)
        cmd.ExecuteNonQuery()
    End Sub

    ' Set the timestamp of the datafile
    Private Sub SetTimestamp(ByVal timestamp As DateTime)
        Dim paramDT As New eDBParameter("@DT", DbType.Int64)
        Dim cmd As eDBCommand
        Dim tx As IDbTransaction
        Dim sql As String

        paramDT.Value = timestamp.ToFileTime()

        tx = m_conn.BeginTransaction()

        Try
            sql = "DELETE FROM STAMP;"
            sql += "INSERT INTO STAMP VALUES(@DT); "
            sql += "UPDATE ACCESS SET LASTACCESS = @DT; "

            cmd = New eDBCommand(sql, m_conn)
            cmd.Parameters.Add(paramDT)
            cmd.ExecuteNonQuery()

            tx.Commit()

        Catch ex As Exception
            tx.Rollback()
            Throw ex
        End Try
    End Sub

#End Region

End Class
