Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports Ronin

' The program's windows and its Shared state (CGlobals) are used by one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    ''' <summary>
    ''' CMain.Main, offline, as far as the main window's loop: the window it runs is bound to the
    ''' Card Registry, lists its cards and opens the data files. Closing it ends Main.
    ''' </summary>
    <Fact>
    Public Sub Main_OpensTheMainWindow_BoundToTheRegistry()
        Dim status As String = Nothing, cards As Integer = -1, sets As Integer = -1, favorites As Boolean
        Dim onIdle As EventHandler = _
            Sub()
                For Each form As Form In Application.OpenForms
                    If TypeOf form Is CMainForm AndAlso form.Visible AndAlso status Is Nothing Then
                        status = FindAll(Of StatusBar)(form)(0).Text
                        cards = FindAll(Of CCardListView)(form)(0).Controls.OfType(Of ListView)().First().Items.Count
                        sets = FindAll(Of CCardSetTreeView)(form)(0).Controls.OfType(Of TreeView)().First().Nodes.Count
                        favorites = CGlobals.Favorites.Contains("My Favorites")
                        form.Close()
                        Exit For
                    End If
                Next
            End Sub
        Dim main As New Thread(Sub() CMain.Main(New String() {}))
        Dim startup As CStartupOptions = New COptions().Startup
        Dim wasOffline As Boolean = startup.OfflineMode

        startup.OfflineMode = True
        AddHandler Application.Idle, onIdle
        main.SetApartmentState(ApartmentState.STA)
        main.Start()
        Assert.True(main.Join(60000), "the main window did not open and close")
        RemoveHandler Application.Idle, onIdle
        startup.OfflineMode = wasOffline

        Assert.Equal(" 21 cards", status)
        Assert.Equal(21, cards)
        Assert.Equal(3, sets)
        Assert.True(favorites)
    End Sub

    Friend Shared Function FindAll(Of T As Control)(ByVal root As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In root.Controls
            If TypeOf child Is T Then found.Add(CType(child, T))
            found.AddRange(FindAll(Of T)(child))
        Next
        Return found
    End Function
End Class
