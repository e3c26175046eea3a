Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports Ronin

''' <summary>
''' The program's online jobs against the web service stand-in, reached through http_proxy as the
''' program's default proxy setting reads it: the start-up update, the card workspace's rulings and
''' the offline mode. The user's offline rulings are put aside while they run.
''' </summary>
Public Class OnlineTests
    Implements IDisposable

    Private ReadOnly m_service As New CStandIn()
    Private ReadOnly m_master As String = CDataFileManager.MasterFileName
    Private ReadOnly m_original As Byte() = File.ReadAllBytes(m_master)
    Private ReadOnly m_data As New CUserData()

    Public Sub New()
        Environment.SetEnvironmentVariable("http_proxy", m_service.Proxy.Address.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("http_proxy", Nothing)
        File.WriteAllBytes(m_master, m_original)
        m_service.Dispose()
        m_data.Dispose()
    End Sub

    ''' <summary>
    ''' CMain.Main online, answering its message boxes: returns the number of cards the main window
    ''' lists; each box's title and text go to boxes. onOffer runs when the update is offered.
    ''' </summary>
    Private Function RunOnline(ByVal onOffer As Action, ByVal boxes As List(Of String)) As Integer
        Dim cards As Integer = -1
        RunMain(False, Sub(form) cards = Part(Of ListView)(Part(Of CCardListView)(form, "m_cardListView"), "m_listView").Items.Count,
                Sub(box)
                    If box.Text = "Update Available" Then onOffer()
                    Answer(boxes)(box)
                End Sub)
        Return cards
    End Function

    <Fact>
    Public Sub StartUp_InstallsAChangedRegistry()
        Dim boxes As New List(Of String)
        Dim ds As New DataSet()
        ds.ReadXml(m_service.Registry, XmlReadMode.ReadSchema)
        Dim spell As DataRow = ds.Tables("SPELL_CARD").Rows(0)
        Dim card As DataRow = ds.Tables("CARD").NewRow()
        Dim kind As DataRow = ds.Tables("SPELL_CARD").NewRow()
        card.ItemArray = spell.GetParentRow("spell_card_to_card").ItemArray
        card("cardid") = Guid.NewGuid()
        card("name") = "Evening Harvest"
        kind.ItemArray = spell.ItemArray
        kind("cardid") = card("cardid")
        ds.Tables("CARD").Rows.Add(card)
        ds.Tables("SPELL_CARD").Rows.Add(kind)
        ds.WriteXml(m_service.Registry, XmlWriteMode.WriteSchema)

        ' offered, downloaded, checked, backed up and loaded
        Assert.Equal(22, RunOnline(Sub() Return, boxes))
        Assert.StartsWith("Update Available: ", Assert.Single(boxes))
        Assert.Equal(m_original, File.ReadAllBytes(Path.ChangeExtension(m_master, ".bak")))
    End Sub

    <Fact>
    Public Sub StartUp_RefusesADownloadThatDoesNotMatchItsMD5()
        Dim boxes As New List(Of String)
        File.AppendAllText(m_service.Registry, " ")

        ' the served file changes again after the offer
        Assert.Equal(21, RunOnline(Sub() File.AppendAllText(m_service.Registry, " "), boxes))
        Assert.Equal(New String() {"Update Available", "Update Operation Failed"}, boxes.Select(Function(b) b.Remove(b.IndexOf(":"))))
        Assert.Equal(m_original, File.ReadAllBytes(m_master))
    End Sub

    ''' <summary>
    ''' A card chosen in the Cards list, the first after the start, shows its stats, text and the
    ''' rulings the service answers, set on the UI thread, and its context menu copies them; with
    ''' the service gone the download fails, and the status bar's error, double-clicked, tells why.
    ''' </summary>
    <Fact>
    Public Sub CardWorkspace_ShowsTheServicesRulings_CopiesThem_AndTellsAFailedDownload()
        Dim boxes As New List(Of String)
        Dim bullet As String = CGlobals.BulletChar
        RunMain(False, Sub(form)
                           Dim workspace As CCardWorkspace = Part(Of CCardWorkspace)(form, "m_cardWorkspace")
                           Dim rulings As Control = Part(Of Control)(workspace, "m_rulings")
                           Dim writeIn As TextBox = Part(Of TextBox)(Part(Of CCardListView)(form, "m_cardListView"), "m_writeIn")
                           Dim copied As Func(Of String, String) =
                               Function(item)
                                   Part(Of MenuItem)(workspace, item).PerformClick()
                                   Return Clipboard.GetText().Replace(vbCr, "")
                               End Function
                           Dim ui As Threading.Thread = Threading.Thread.CurrentThread, offThread As Boolean
                           AddHandler rulings.TextChanged, Sub() offThread = offThread OrElse Threading.Thread.CurrentThread IsNot ui
                           Dim data As String = "Ashen Lantern Keeper" & vbLf & "Effect Monster (Spellcaster / FIRE / 4 Stars / ATK 1500 / DEF 1000)" & vbLf & vbLf &
                                                "Once per turn: draw 1 card, then discard 1 card." & vbLf
                           Dim served As String = bullet & " If you have no card in your hand after drawing, you still discard the drawn card." & vbLf & vbLf &
                                                  bullet & " The effect can be used in the turn this card is summoned."

                           Enter(writeIn, "Ashen Lantern Keeper")
                           PumpUntil(Function() rulings.Text <> "Downloading...", 30)
                           Assert.Equal(served, rulings.Text.Replace(vbCr, ""))
                           Assert.False(offThread, "the first card's rulings reached the workspace off the UI thread")
                           Assert.Equal(data, copied("m_copyData"))
                           Assert.Equal(served, copied("m_copyRulings"))
                           Assert.Equal(data & vbLf & served, copied("m_copyAll"))
                           Enter(writeIn, "Quiet Harvest")
                           PumpUntil(Function() rulings.Text <> "Downloading...", 30)
                           Assert.Equal(bullet & " There are no published rulings for ""Quiet Harvest"".", rulings.Text)

                           m_service.Dispose()
                           Enter(writeIn, "Copperwing Drake")
                           PumpUntil(Function() rulings.Text <> "Downloading...", 60)
                           Assert.Equal("Error(s) occurred during download.", rulings.Text)
                           Raise(Part(Of StatusBar)(form, "m_statusBar"), "OnDoubleClick", EventArgs.Empty)

                           ' Downloads ended and begun in quick succession each stop their progress.
                           Dim status As CRoninStatusBar = Part(Of CRoninStatusBar)(form, "m_statusBar")
                           Dim bar As Control = Part(Of Control)(status, "m_progressBar")
                           status.BeginNetworkOperation() : status.EndNetworkOperation()
                           status.BeginNetworkOperation() : status.EndNetworkOperation()
                           PumpUntil(Function() False, 2)
                           Assert.False(bar.Visible, "the progress bar stayed after its downloads ended")
                       End Sub, Answer(boxes))

        Assert.Equal("Network Error: [System.Web.Services]" & vbCrLf & vbCrLf & "Error: ConnectFailure (Connection refused)", Assert.Single(boxes))
    End Sub

    ''' <summary>
    ''' File > Enable Offline Mode downloads every ruling into the offline file: the flag tells
    ''' when they expire and a card shows its stored rulings; Enable Online Mode takes the flag away.
    ''' </summary>
    <Fact>
    Public Sub OfflineMode_StoresEveryRuling_ACardShowsThem_OnlineModeAgain()
        Dim boxes As New List(Of String)
        Dim bullet As String = CGlobals.BulletChar
        RunMain(False, Sub(form)
                           Dim mode As MenuItem = Part(Of MenuItem)(form, "m_fileMenuMode")
                           Dim flag As Control = Part(Of Control)(form, "m_offlineModeFlag")
                           Dim rulings As Control = Part(Of Control)(Part(Of CCardWorkspace)(form, "m_cardWorkspace"), "m_rulings")
                           Dim writeIn As TextBox = Part(Of TextBox)(Part(Of CCardListView)(form, "m_cardListView"), "m_writeIn")

                           mode.PerformClick()
                           Assert.True(flag.Visible AndAlso CGlobals.Options.Startup.OfflineMode)
                           Assert.Equal("Offline Mode [Expires " & Date.Now.AddDays(5).ToString("dd MMMM") & "]", flag.Text)
                           Assert.Equal("Enable &Online Mode", mode.Text)
                           Enter(writeIn, "Stormcrown Hydra")
                           Assert.Equal(bullet & " The destroyed card is chosen when the effect resolves." & vbLf & vbLf &
                                        bullet & " If there is no other card on the field, Stormcrown Hydra can destroy itself.", rulings.Text.Replace(vbCr, ""))
                           Enter(writeIn, "Quiet Harvest")
                           Assert.Equal(bullet & " There are no stored offline rulings for ""Quiet Harvest"".", rulings.Text)

                           mode.PerformClick()
                           Assert.False(flag.Visible OrElse CGlobals.Options.Startup.OfflineMode)
                           Assert.Equal("Enable &Offline Mode", mode.Text)
                       End Sub, Answer(boxes))

        Assert.Empty(boxes)
    End Sub

    ''' <summary>
    ''' Offline rulings past their five days, or read with the clock set back, are deleted when a
    ''' card asks for them, and the user is told why.
    ''' </summary>
    <Theory>
    <InlineData(-6 * 24, "Offline Rulings Expired")>
    <InlineData(7, "System Clock Altered")>
    Public Sub OfflineMode_ExpiredRulingsOrAClockSetBack_AreDeletedAndTold(ByVal hoursAgo As Integer, ByVal title As String)
        Dim boxes As New List(Of String)
        Dim file As brinonex.datafile.rulings.yugioh.CRulings = brinonex.datafile.rulings.yugioh.CRulingsFile.Open(CDataFileManager.RulingsFileName, True)
        file.Timestamp = Date.Now.AddHours(hoursAgo)
        file.SetRulings(OpenRegistry().LookupCardID("Stormcrown Hydra"), New ArrayList({"A stored ruling."}))
        file.Dispose()

        RunMain(True, Sub(form)
                          Dim rulings As Control = Part(Of Control)(Part(Of CCardWorkspace)(form, "m_cardWorkspace"), "m_rulings")
                          ' clicked (a message box shown from DoEvents gets no Idle under Mono, so no answer)
                          ClickCard(form, "Stormcrown Hydra")
                          Assert.Equal(CGlobals.BulletChar & " There are no stored offline rulings for ""Stormcrown Hydra"".", rulings.Text)
                          Assert.Equal("Offline Mode [Rulings Expired]", Part(Of Control)(form, "m_offlineModeFlag").Text)
                          Assert.True(CGlobals.Rulings.Empty)
                      End Sub, Answer(boxes))

        Assert.StartsWith(title & ": ", Assert.Single(boxes))
    End Sub

    ''' <summary>
    ''' With the service out of reach, start-up tells of the network problem, at the ping or (the
    ''' ping turned off) at the update check, and runs offline.
    ''' </summary>
    <Theory>
    <InlineData(True, "RONIN: Network problems are preventing RONIN from communicating over the Internet.")>
    <InlineData(False, "RONIN: The check for updates could not reach the RONIN web service.")>
    Public Sub StartUp_ServiceOutOfReach_TellsTheNetworkProblem_AndRunsOffline(ByVal ping As Boolean, ByVal told As String)
        Dim boxes As New List(Of String)
        Dim putBack As Action = SavedOptions()
        Dim options As New COptions()
        m_service.Dispose()

        options.Startup.Ping = ping
        Try
            RunMain(False, Sub(form)
                               Assert.True(CGlobals.Options.Startup.OfflineMode)
                               Assert.True(Part(Of Control)(form, "m_offlineModeFlag").Visible)
                           End Sub, Answer(boxes))
        Finally
            putBack()
        End Try

        Assert.StartsWith(told, Assert.Single(boxes))
    End Sub
End Class
