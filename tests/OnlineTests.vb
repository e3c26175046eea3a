Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml
Imports Xunit
Imports Ronin
Imports ZalreNo.Application.Databases.Yugioh

''' <summary>
''' The program's online jobs against the web service stand-in, reached through http_proxy as the
''' program's default proxy setting reads it.
''' </summary>
Public Class OnlineTests
    Implements IDisposable

    Private ReadOnly m_service As New CStandIn()
    Private ReadOnly m_master As String = CDataFileManager.MasterFileName
    Private ReadOnly m_original As Byte() = File.ReadAllBytes(m_master)

    Public Sub New()
        Environment.SetEnvironmentVariable("http_proxy", m_service.Proxy.Address.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("http_proxy", Nothing)
        File.WriteAllBytes(m_master, m_original)
        m_service.Dispose()
    End Sub

    ''' <summary>
    ''' CMain.Main online, answering its message boxes: returns the number of cards the main window
    ''' lists, and the title of each box in turn. onOffer runs when the update is offered.
    ''' </summary>
    Private Function RunOnline(ByVal onOffer As Action, ByVal boxes As List(Of String)) As Integer
        Dim cards As Integer = -1
        RunMain(False, Sub(form) cards = Part(Of ListView)(Part(Of CCardListView)(form, "m_cardListView"), "m_listView").Items.Count,
                Sub(box)
                    boxes.Add(box.Text)
                    If box.Text = "Update Available" Then onOffer()
                    For Each button As Button In FindAll(Of Button)(box)
                        If button.Text.Replace("&", "") = "Yes" OrElse button.Text = "OK" Then button.PerformClick()
                    Next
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
        Assert.Equal(New String() {"Update Available"}, boxes.ToArray())
        Assert.Equal(m_original, File.ReadAllBytes(Path.ChangeExtension(m_master, ".bak")))
    End Sub

    <Fact>
    Public Sub StartUp_RefusesADownloadThatDoesNotMatchItsMD5()
        Dim boxes As New List(Of String)
        File.AppendAllText(m_service.Registry, " ")

        ' the served file changes again after the offer
        Assert.Equal(21, RunOnline(Sub() File.AppendAllText(m_service.Registry, " "), boxes))
        Assert.Equal(New String() {"Update Available", "Update Operation Failed"}, boxes.ToArray())
        Assert.Equal(m_original, File.ReadAllBytes(m_master))
    End Sub

    <Fact>
    Public Sub OfflineDownload_StoresEveryRulingOfAKnownCard()
        Dim file As String = Path.Combine(Path.GetTempPath(), "ronin-tests-" & Guid.NewGuid().ToString("N") & ".orl")
        Dim db As New CDatabase(m_master)
        Dim served As New XmlDocument()
        Dim known As Integer = 0
        db.Open(False)
        served.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "rulings.xml"))
        CGlobals.Options = New COptions()
        CGlobals.Rulings = brinonex.datafile.rulings.yugioh.CRulingsFile.Open(file, True)
        Try
            Assert.Equal(DialogResult.OK, New COfflineRulingsDownload(db, True).ShowDialog())

            For Each card As XmlElement In served.SelectNodes("/rulings/card")
                Dim id As Guid = db.LookupCardID(card.GetAttribute("name"))
                Dim expected As New List(Of String)
                For Each ruling As XmlNode In card.SelectNodes("ruling")
                    expected.Add(ruling.InnerText)
                Next
                If id <> Guid.Empty Then
                    known += 1
                    Assert.Equal(expected.ToArray(), CGlobals.Rulings.GetRulings(id).ToArray())
                End If
            Next
            Assert.InRange(known, 2, served.SelectNodes("/rulings/card").Count - 1)
        Finally
            CGlobals.Rulings.Dispose()
            IO.File.Delete(file)
        End Try
    End Sub
End Class
