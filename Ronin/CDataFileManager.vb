' Works out where the master data file, its backup and the user's favorites and rulings files
' live, and swaps in a new master. The master and its backup sit beside the executable, while
' favorites and rulings go under the application data folders. ReplaceMaster calls BackupMaster
' before it overwrites anything, so the previous master survives as the backup. Both methods reset
' file attributes first, so that a read-only target does not make the copy or delete fail.
' FavoritesFolderName reads CGlobals.Options, so the options must be loaded before any favorites
' path is asked for.
Imports System.IO
Imports System.Windows.Forms
Imports brinonex.data.md5

''' <summary>
''' Manages Ronin data, backup files and user library files.
''' </summary>
Public Class CDataFileManager
  Private Const MASTER_DATAFILE_NAME As String = "ronin_en.edb"
  Private Const BACKUP_DATAFILE_NAME As String = "ronin_en.bak"
  Private Const RONIN_FAVORITES_FILE As String = "ronin.fav"
  Private Const RONIN_RULINGS_FILE As String = "ronin.orl"
  Private Const BRINONEX_APPDATA_FOLDER As String = "Brinonex Group"
  Private Const BRINONEX_FAVORITES_FOLDER As String = "Favorites"
  Private Const BRINONEX_RULINGS_FOLDER As String = "Offline Rulings"
  ''' <summary>
  ''' Copy the current master to a backup file.
  ''' </summary>
  Public Shared Sub BackupMaster()
    Dim backup As String
    Dim master As String = MasterFileName
    backup = Application.StartupPath & Path.DirectorySeparatorChar & BACKUP_DATAFILE_NAME
    ' If there is no master, nothing is copied and any earlier backup stays as it was.
    If Not File.Exists(master) Then Return
    ' Clearing the attributes lets File.Copy overwrite a backup that was left read-only.
    If File.Exists(backup) Then File.SetAttributes(backup, FileAttributes.Normal)
    File.Copy(master, backup, True)
  End Sub
  ''' <summary>
  ''' Replace the master with the specified temporary file.
  ''' </summary>
  Public Shared Sub ReplaceMaster(ByVal src As String, ByVal move As Boolean)
    Dim master As String

    ' backup current master
    BackupMaster()

    ' copy over master file
    master = MasterFileName
    If File.Exists(master) Then File.SetAttributes(master, FileAttributes.Normal)
    ' With move False the source file stays where it is. With move True the old master is deleted
    ' first, because File.Move will not overwrite an existing destination.
    If Not move Then
      File.Copy(src, master, True)
    Else
      If File.Exists(master) Then File.Delete(master)
      File.Move(src, master)
    End If
  End Sub
  Public Shared ReadOnly Property FavoritesFileName() As String
    Get
      Return FavoritesFolderName & Path.DirectorySeparatorChar & RONIN_FAVORITES_FILE
    End Get
  End Property
  Public Shared ReadOnly Property FavoritesFolderName() As String
    Get
      Dim folder As String
      ' Favorites are per user unless shared favorites are turned on, in which case they go in the
      ' machine-wide common application data folder.
      If Not CGlobals.Options.Startup.SharedFavorites Then
        folder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
      Else
        folder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
      End If

      ' append brinonex data folder
      folder = Path.Combine(folder, BRINONEX_APPDATA_FOLDER)
      Return Path.Combine(folder, BRINONEX_FAVORITES_FOLDER)
    End Get
  End Property
  ''' <summary>
  ''' Returns if a master data file is actually present on the system.
  ''' </summary>
  Public Shared ReadOnly Property MasterExists() As Boolean
    Get
      Return File.Exists(MasterFileName)
    End Get
  End Property
  Public Shared ReadOnly Property MasterFileName() As String
    Get
      Return Application.StartupPath & Path.DirectorySeparatorChar & MASTER_DATAFILE_NAME
    End Get
  End Property
  Public Shared ReadOnly Property MasterMD5() As String
    Get
      ' Returns an empty string when there is no master, instead of letting the hash call fail on
      ' a missing file.
      If Not File.Exists(MasterFileName) Then Return String.Empty
      Return brinonex.data.md5.GenerateHashFromFile(MasterFileName)
    End Get
  End Property
  Public Shared ReadOnly Property RulingsFileName() As String
    Get
      Return RulingsFolderName & Path.DirectorySeparatorChar & RONIN_RULINGS_FILE
    End Get
  End Property
  Public Shared ReadOnly Property RulingsFolderName() As String
    Get
      ' Rulings always use the machine-wide folder, whatever the shared-favorites setting is.
      Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

      ' append brinonex data folder
      folder = Path.Combine(folder, BRINONEX_APPDATA_FOLDER)
      Return Path.Combine(folder, BRINONEX_RULINGS_FOLDER)
    End Get
  End Property
End Class
