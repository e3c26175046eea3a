Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports Ronin
Imports ZalreNo.Application.Databases.Yugioh

''' <summary>
''' The print jobs: each document kind laid out from the shipped Card Registry (preview rendering),
''' the offline rulings gathering, the progress window printing to the printer, the page setup.
''' </summary>
Public Class PrintTests

    Private ReadOnly m_db As CDatabase = OpenRegistry()

    ''' <summary>Renders doc on pages of the given margins and returns the number of pages.</summary>
    Private Shared Function Pages(ByVal doc As PrintDocument, ByVal margins As Margins) As Integer
        Dim preview As New PreviewPrintController
        doc.DefaultPageSettings.Margins = margins
        doc.PrintController = preview
        doc.Print()
        Return preview.GetPreviewPageInfo().Length
    End Function

    Private Shared Sub RunSta(ByVal job As ThreadStart)
        Dim t As New Thread(job)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Assert.True(t.Join(60000), "the window did not close")
    End Sub

    Private Function SeriesId(ByVal code As String) As Guid
        Return CType(m_db.Tables.Series.Select("code = '" & code & "'")(0)("seriesid"), Guid)
    End Function

    <Fact>
    Public Sub ChecklistAndSpoiler_ListTheSetsPrintsInNumberOrder_OverPages()
        Dim checklist As New CChecklistPrintItems(SeriesId("EMB"), m_db)
        Dim spoiler As New CSpoilerPrintItems(SeriesId("EMB"), m_db)
        Dim first As CChecklistPrintItem = CType(checklist.Items(0), CChecklistPrintItem)
        Dim card As CSpoilerPrintItem = CType(spoiler.Items(1), CSpoilerPrintItem)

        Assert.Equal("Ember Vault", checklist.Description)
        Assert.Equal("EMB-001 Copperwing Drake Normal (4/1600/1200) Common", String.Join(" ", first.Number, first.Name, first.Stats, first.Print))
        Assert.Equal(Enumerable.Range(1, 7).Select(Function(i) "EMB-00" & i), checklist.Items.Cast(Of CChecklistPrintItem)().Select(Function(i) i.Number))
        Assert.Equal("EMB-002 Ashen Lantern Keeper|Effect Monster (Spellcaster / FIRE / 4 Stars / ATK 1500 / DEF 1000)|58203947 Rare",
                     String.Join("|", card.Number & " " & card.Name, card.Stats, card.Passcode & " " & card.Print))

        Assert.Equal(1, Pages(New CChecklistPrintDocument(checklist), New Margins(100, 100, 100, 100)))
        Assert.Equal(2, Pages(New CChecklistPrintDocument(checklist), New Margins(100, 100, 100, 880)))
        Assert.Equal(1, Pages(New CSpoilerPrintDocument(spoiler), New Margins(100, 100, 100, 100)))
        Assert.Equal(3, Pages(New CSpoilerPrintDocument(spoiler), New Margins(100, 100, 100, 700)))
    End Sub

    <Fact>
    Public Sub RestrictionList_ListsEachLevelsCardsOverPages()
        Dim row As DataRow = m_db.Tables.RestrictionList.Select("format = 'Open'", "effective")(0)
        Dim list As New CResListPrintItems(CType(row("reslistid"), Guid), m_db)

        Assert.Equal("Open 2005-10-01", list.Format & " " & list.EffectiveDate.ToString("yyyy-MM-dd"))
        Assert.Equal(New Object() {"Stormcrown Hydra"}, list.ForbiddenCards.ToArray())
        Assert.Equal(New Object() {"Obsidian Reaper"}, list.LimitedCards.ToArray())
        Assert.Equal(New Object() {"Hidden Snare", "Quiet Harvest"}, list.SemiLimitedCards.ToArray())
        Assert.Equal(1, Pages(New CResListPrintDocument(list), New Margins(100, 100, 100, 100)))
        Assert.Equal(2, Pages(New CResListPrintDocument(New CResListPrintItems(CType(row("reslistid"), Guid), m_db)), New Margins(100, 100, 100, 880)))
    End Sub

    <Fact>
    Public Sub Rulings_PrintEveryRulingOnce_AndOnlyCardsWithRulingsLeavesTheOthersOut()
        Dim hydra As Guid = m_db.LookupCardID("Stormcrown Hydra")
        Dim queue As Func(Of CRulingsPrintItems) =
            Function()
                Dim items As New CRulingsPrintItems
                For Each card As DataRow In m_db.Tables.Card.Rows
                    Dim id As Guid = CType(card("cardid"), Guid)
                    items.Add(CRulingsPrintItem.FromCardID(m_db, id, If(id = hydra, New ArrayList({"The only ruling."}), Nothing)), False)
                Next
                items.Sort()
                Return items
            End Function
        Dim item As CRulingsPrintItem = CRulingsPrintItem.FromCardID(m_db, hydra, New ArrayList(Enumerable.Range(1, 60).Select(Function(i) "Ruling " & i & " of a long list.").ToArray()))
        Dim spanning As New CRulingsPrintItems

        Assert.Equal("Stormcrown Hydra|Fusion Monster (Dragon / WIND / 8 Stars / ATK 2800 / DEF 2300)", item.Name & "|" & item.Stats)
        Assert.Equal(2, Pages(New CRulingsPrintDocument(queue(), Date.Now, False), New Margins(100, 100, 100, 100)))
        Assert.Equal(1, Pages(New CRulingsPrintDocument(queue(), Date.Now, True), New Margins(100, 100, 100, 100)))

        ' A card whose rulings run past the page goes on under "(Cont.)" until none is left.
        spanning.Add(item)
        Assert.Equal(3, Pages(New CRulingsPrintDocument(spanning, Date.Now), New Margins(100, 100, 100, 500)))
        Assert.Equal(0, item.RulingsQueue.Count)
        Assert.Equal(0, spanning.Count)
    End Sub

    <Fact>
    Public Sub GatherOfflineRulings_FillsEachQueuedCardFromTheOfflineFile()
        Dim file As String = Path.Combine(Path.GetTempPath(), "ronin-rulings-" & Guid.NewGuid().ToString("N"))
        Dim saved As brinonex.datafile.rulings.yugioh.CRulings = CGlobals.Rulings
        Dim drake As Guid = m_db.LookupCardID("Copperwing Drake"), gale As Guid = m_db.LookupCardID("Sudden Gale")
        Dim queue As New CRulingsPrintItems
        Dim result As DialogResult

        CGlobals.Rulings = brinonex.datafile.rulings.yugioh.CRulingsFile.Open(file, True)
        Try
            CGlobals.Rulings.Timestamp = Date.Now
            CGlobals.Rulings.SetRulings(drake, New ArrayList({"First.", "Second."}))
            queue.Add(CRulingsPrintItem.FromCardID(m_db, drake))
            queue.Add(CRulingsPrintItem.FromCardID(m_db, gale))
            RunSta(Sub() result = New CGatherOfflineRulings(queue).ShowDialog())
        Finally
            CGlobals.Rulings.Dispose()
            CGlobals.Rulings = saved
            System.IO.File.Delete(file)
        End Try

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal({"Copperwing Drake: First. Second.", "Sudden Gale: "},
                     queue.Cast(Of CRulingsPrintItem)().Select(Function(i) i.Name & ": " & String.Join(" ", i.RulingsQueue.ToArray())))
    End Sub

    ''' <summary>
    ''' As CMainForm.PrintDocument and the restriction list print it: the progress window prints the
    ''' document, shows each page and closes with OK; the footers leave the shared default format.
    ''' </summary>
    <Fact>
    Public Sub PrintController_PrintsTheDocumentToThePrinter_ShowingEachPage()
        Dim item As CRulingsPrintItem = CRulingsPrintItem.FromCardID(m_db, m_db.LookupCardID("Hidden Snare"),
            New ArrayList(Enumerable.Range(1, 80).Select(Function(i) "Ruling " & i & ".").ToArray()))
        Dim queue As New CRulingsPrintItems
        Dim doc As CRulingsPrintDocument
        Dim file As String = Path.Combine(Path.GetTempPath(), "ronin-print-" & Guid.NewGuid().ToString("N") & ".ps")
        Dim result As DialogResult, label As String = Nothing, units As New List(Of String)

        queue.Add(item)
        doc = New CRulingsPrintDocument(queue, Date.Now)
        ' Mono writes the file, then also queues it on the printer (the PDF stand-in).
        doc.PrinterSettings.PrintToFile = True
        doc.PrinterSettings.PrintFileName = file
        AddHandler doc.PrintPage, Sub(s, e) units.Add(e.Graphics.PageUnit.ToString() & " " & e.Graphics.Transform.Elements(0).ToString(Globalization.CultureInfo.InvariantCulture))
        RunSta(Sub()
                   Dim dlg As New CPrintController(doc)
                   result = dlg.ShowDialog()
                   label = FindAll(Of Label)(dlg).Single(Function(l) l.Text.StartsWith("Page")).Text
               End Sub)
        Try
            Assert.Equal(DialogResult.OK, result)
            Assert.Equal(0, item.RulingsQueue.Count)
            Assert.Equal("Page " & units.Count, label)
            Assert.True(units.Count > 1)
            ' Mono's printer graphics draws text in points: the pages are drawn in points scaled to hundredths of an inch.
            Assert.All(units, Sub(u) Assert.Equal(If(Environment.OSVersion.Platform = PlatformID.Unix, "Point 0.72", "Display 1"), u))
            Assert.True(New FileInfo(file).Length > 0)
            Assert.Equal(StringAlignment.Near, StringFormat.GenericDefault.Alignment)
        Finally
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub PageSetup_IsSavedAndTakenByTheNextDocument()
        Dim keyName As String = "Software\ronin-tests-" & Guid.NewGuid().ToString("N")
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName)
        Dim doc As New CChecklistPrintDocument(New CChecklistPrintItems(SeriesId("EMB"), m_db))
        Dim landscape As Boolean, margins As Point
        Try
            With New CPrintOptions(key)
                .PageSettings.Landscape = True
                .PageSettings.Margins.Left = 150
                .PageSettings.Margins.Top = 50
                .Save()
            End With
            With New CPrintOptions(key)
                doc.DefaultPageSettings = .PageSettings
                doc.PrinterSettings = .PrinterSettings
            End With
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(keyName)
        End Try
        AddHandler doc.PrintPage, Sub(s, e)
                                      landscape = e.PageSettings.Landscape
                                      margins = e.MarginBounds.Location
                                  End Sub
        doc.PrintController = New PreviewPrintController
        doc.Print()

        Assert.True(landscape)
        Assert.Equal(New Point(150, 50), margins)
    End Sub
End Class
