Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Xunit
Imports Ronin
Imports ZalreNo.Application.Databases.Yugioh

''' <summary>
''' The print jobs, run through the program to the printer stand-in, and the page breaks of each
''' document kind laid out from the shipped Card Registry (preview rendering).
''' </summary>
Public Class PrintTests

    ''' <summary>
    ''' The card registry every test here reads; xUnit builds a new instance of the class for each
    ''' test, so each test opens its own.
    ''' </summary>
    Private ReadOnly m_db As CDatabase = OpenRegistry()

    ''' <summary>Renders doc on pages of the given margins and returns the number of pages.</summary>
    Private Shared Function Pages(ByVal doc As PrintDocument, ByVal margins As Margins) As Integer
        ' A PreviewPrintController renders each page to an image instead of sending it to a
        ' printer, and GetPreviewPageInfo holds one entry per page rendered, so its length is the
        ' page count.
        Dim preview As New PreviewPrintController
        ' Margins are in hundredths of an inch (100 is one inch), and they are set before Print so
        ' that every page of this run is laid out inside them.
        doc.DefaultPageSettings.Margins = margins
        doc.PrintController = preview
        ' Print runs synchronously, raising PrintPage again for as long as the document reports
        ' more pages, so the preview is complete when it returns.
        doc.Print()
        Return preview.GetPreviewPageInfo().Length
    End Function

    Private Function SeriesId(ByVal code As String) As Guid
        ' Takes the first series row with that code; a code with no row throws here instead of
        ' yielding an empty Guid.
        Return CType(m_db.Tables.Series.Select("code = '" & code & "'")(0)("seriesid"), Guid)
    End Function

    ''' <summary>
    ''' A document printed again (a preview, then the printer) lays out the same pages.
    ''' </summary>
    <Fact>
    Public Sub ChecklistAndSpoiler_ListTheSetsPrintsInNumberOrder_OverPages()
        ' The item lists are built once and shared by a throwaway document and a reused one, so
        ' the repeated prints below also show that printing leaves the shared items reusable.
        Dim checklist As New CChecklistPrintItems(SeriesId("EMB"), m_db)
        Dim spoiler As New CSpoilerPrintItems(SeriesId("EMB"), m_db)
        Dim checklistDoc As New CChecklistPrintDocument(checklist)
        Dim spoilerDoc As New CSpoilerPrintDocument(spoiler)

        ' Range(1, 7) with "EMB-00" gives EMB-001 to EMB-007, so this checks both the seven
        ' numbers and their order.
        Assert.Equal(Enumerable.Range(1, 7).Select(Function(i) "EMB-00" & i), checklist.Items.Cast(Of CChecklistPrintItem)().Select(Function(i) i.Number))
        ' With one-inch margins all round, the whole checklist fits on one page.
        Assert.Equal(1, Pages(New CChecklistPrintDocument(checklist), New Margins(100, 100, 100, 100)))
        ' A bottom margin of 880 (8.8 inches) shrinks the printable height, so the same list runs
        ' onto a second page.
        Assert.Equal(2, Pages(checklistDoc, New Margins(100, 100, 100, 880)))
        ' Printing the same document again must give the same count; if layout position carried
        ' over from the last print, this run would start mid-list and give a different number.
        Assert.Equal(2, Pages(checklistDoc, New Margins(100, 100, 100, 880)))
        Assert.Equal(1, Pages(New CSpoilerPrintDocument(spoiler), New Margins(100, 100, 100, 100)))
        ' The spoiler's entries are taller, so the same kind of short page takes three pages
        ' instead of two.
        Assert.Equal(3, Pages(spoilerDoc, New Margins(100, 100, 100, 700)))
        Assert.Equal(3, Pages(spoilerDoc, New Margins(100, 100, 100, 700)))

        ' A card taller than a page is drawn, cut, on a page of its own, and the document ends.
        Dim tall As Task(Of Integer) = Task.Run(Function() Pages(New CSpoilerPrintDocument(spoiler), New Margins(100, 100, 100, 950)))
        Assert.True(tall.Wait(10000), "a card taller than the page was pushed on to page after page")
        ' Result is read only after Wait has returned true, so it does not block here.
        Assert.Equal(8, tall.Result)
    End Sub

    ''' <summary>
    ''' The restriction list goes on over pages and prints again the same; a card's name is drawn as
    ''' wide as it was measured.
    ''' </summary>
    <Fact>
    Public Sub RestrictionList_GoesOnOverPages()
        ' The sort "effective" puts the earliest Open format list first, and (0) takes it.
        Dim list As Guid = CType(m_db.Tables.RestrictionList.Select("format = 'Open'", "effective")(0)("reslistid"), Guid)
        ' This document is kept for the two repeated prints, while the one-page check builds its
        ' own document and items so that it starts fresh.
        Dim doc As New CResListPrintDocument(New CResListPrintItems(list, m_db))

        Assert.Equal(1, Pages(New CResListPrintDocument(New CResListPrintItems(list, m_db)), New Margins(100, 100, 100, 100)))
        Assert.Equal(2, Pages(doc, New Margins(100, 100, 100, 880)))
        Assert.Equal(2, Pages(doc, New Margins(100, 100, 100, 880)))

        ' The Using disposes the font, the graphics and the bitmap when the block ends.
        Using page As New Bitmap(850, 1100), g As Graphics = Graphics.FromImage(page), font As New Font(CGlobals.PrintFont.FontFamily, 10)
            ' The margin width is the measured name plus 10 pixels, just wide enough for the name;
            ' a name drawn wider than it was measured would wrap and make Render's height differ
            ' from CalculateHeight's.
            Dim width As Integer = CInt(g.MeasureString("Stormcrown Hydra", font).Width) + 10
            ' MarginBounds start at (100, 100) with the narrow width and 900 high, and PageBounds
            ' cover the whole 850 by 1100 bitmap.
            Dim args As New PrintPageEventArgs(g, New Rectangle(100, 100, width, 900), New Rectangle(0, 0, 850, 1100), New PageSettings())
            Dim section As New CResListDocumentCardSection("Stormcrown Hydra")
            ' Render is given 100, the top of MarginBounds, and the height it reports using must
            ' equal the height measured beforehand.
            Assert.Equal(section.CalculateHeight(args), section.Render(args, 100))
            section.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' A card whose rulings run past the page goes on under "(Cont.)" until none is left.
    ''' </summary>
    <Fact>
    Public Sub Rulings_ACardRunningPastThePage_GoesOnOverPages()
        ' Sixty rulings, "Ruling 1 of a long list." to "Ruling 60 of a long list.", for one card:
        ' more than one page holds.
        Dim item As CRulingsPrintItem = CRulingsPrintItem.FromCardID(m_db, m_db.LookupCardID("Stormcrown Hydra"), New ArrayList(Enumerable.Range(1, 60).Select(Function(i) "Ruling " & i & " of a long list.").ToArray()))
        Dim spanning As New CRulingsPrintItems

        spanning.Add(item)
        ' With a 500 bottom margin the sixty rulings take three pages, and the pages after the
        ' first go on under "(Cont.)".
        Assert.Equal(3, Pages(New CRulingsPrintDocument(spanning, Date.Now), New Margins(100, 100, 100, 500)))
        ' Printing consumes the item: its rulings queue is drained and the item is removed from
        ' the collection, so both end empty.
        Assert.Equal(0, item.RulingsQueue.Count)
        Assert.Equal(0, spanning.Count)
    End Sub

    ''' <summary>
    ''' File > Print, online: each document the print dialog offers, for the card chosen in the list,
    ''' the favorites folder (only its cards with rulings), every card and the set chosen in the
    ''' tree, with the rulings the service answers, reaches the printer.
    ''' </summary>
    <Fact>
    Public Sub FilePrint_EachDocumentTheDialogOffers_ReachesThePrinter()
        ' choice and onlyWithRulings are shared by the two lambdas: print sets them before
        ' clicking File > Print, and the dialog handler reads them to choose the radio button and
        ' the check box.
        Dim choice As String = Nothing, onlyWithRulings As Boolean
        Dim boxes As New List(Of String)
        Dim pages As String()
        ' The service and the user data last only for this test, and http_proxy points the program
        ' at the service until the Finally clears it.
        Using service As New CStandIn(), favorites As New CUserData()
            Environment.SetEnvironmentVariable("http_proxy", service.Proxy.Address.ToString())
            Try
                ' Six prints are made, and pages is indexed in their order: selected card,
                ' favorites folder, all rulings, set rulings, set checklist, set spoiler.
                pages = Printed(6, Sub() RunMain(False, Sub(form)
                                                            Dim print As Action(Of String, Boolean) =
                                                                Sub(radio, only)
                                                                    choice = radio
                                                                    onlyWithRulings = only
                                                                    Part(Of MenuItem)(form, "m_filePrint").PerformClick()
                                                                End Sub
                                                            Dim tree As TreeView = Part(Of TreeView)(Part(Of CCardSetTreeView)(form, "m_setTreeView"), "m_treeView")
                                                            ' Both cards go into the default folder, and only
                                                            ' Stormcrown Hydra gets rulings, so the folder print
                                                            ' with "only rulings" checked must leave Quiet
                                                            ' Harvest out.
                                                            ClickCard(form, "Quiet Harvest")
                                                            Raise(Part(Of LinkLabel)(Part(Of CCardWorkspace)(form, "m_cardWorkspace"), "m_addFavorite"), "OnClick", EventArgs.Empty)
                                                            ClickCard(form, "Stormcrown Hydra")
                                                            Raise(Part(Of LinkLabel)(Part(Of CCardWorkspace)(form, "m_cardWorkspace"), "m_addFavorite"), "OnClick", EventArgs.Empty)
                                                            print("m_selectedCard", False)
                                                            print("m_favoritesFolder", True)
                                                            print("m_allRulings", False)
                                                            ' Tab 1 shows the set tree, and clicking its second
                                                            ' set makes it the set that the last three prints
                                                            ' use.
                                                            Part(Of TabControl)(form, "m_cardListTabs").SelectedIndex = 1
                                                            ClickNode(tree, tree.Nodes(1))
                                                            print("m_setRulings", False)
                                                            print("m_setChecklist", False)
                                                            print("m_setSpoiler", False)
                                                        End Sub,
                                                 Sub(dialog)
                                                     ' Only the print dialog is driven here; any other
                                                     ' box is answered and recorded, and exactly one is
                                                     ' expected: the confirmation for printing every
                                                     ' ruling.
                                                     If TypeOf dialog Is CPrintDialog Then
                                                         Part(Of RadioButton)(dialog, choice).PerformClick()
                                                         ' The first folder in the list is the one both cards
                                                         ' were added to; without a selection, the favorites
                                                         ' print would have no folder.
                                                         If choice = "m_favoritesFolder" Then Part(Of ListView)(dialog, "m_folderList").Items(0).Selected = True
                                                         Part(Of CheckBox)(dialog, "m_onlyRulings").Checked = onlyWithRulings
                                                         Part(Of Button)(dialog, "m_ok").PerformClick()
                                                     Else
                                                         Answer(boxes)(dialog)
                                                     End If
                                                 End Sub))
            Finally
                ' Cleared before the Using disposes the service, so that later tests in the
                ' process do not go through the proxy.
                Environment.SetEnvironmentVariable("http_proxy", Nothing)
            End Try
        End Using

        Assert.StartsWith("Confirm Operation: Printing all published card rulings", Assert.Single(boxes))
        ' (the printed text reads back without its fi, fl and ff ligatures)
        Assert.Contains("Stormcrown Hydra" & vbLf & "Fusion Monster", pages(0))
        Assert.Contains("Stormcrown Hydra can destroy itself.", pages(0))
        Assert.Contains("The destroyed card is chosen", pages(1))
        ' Quiet Harvest has no rulings, and with onlyWithRulings set the folder's page leaves it
        ' out.
        Assert.DoesNotContain("Quiet Harvest", pages(1))
        Assert.All({"Copperwing Drake", "Ashen Lantern Keeper", "Riverglass Sentinel", "Chimera", "Stormcrown Hydra", "Moonwell Oracle",
                    "Wandering Paper Crane", "Gearlock Sidecar", "Rusted Halberd", "Sudden Gale", "Hidden Snare", "Silent Refusal"}, Sub(name) Assert.Contains(name & vbLf, pages(2)))
        ' The all-rulings document lists the cards that have rulings, so Quiet Harvest is absent.
        Assert.DoesNotContain("Quiet Harvest", pages(2))
        Assert.Contains("Silent Refusal can negate a Spell card activated in the damage step.", pages(3))
        Assert.Contains("Inkblot Jester" & vbLf, pages(3))
        Assert.Contains("GLM-008             Silent Refusal", pages(4))
        Assert.Contains("Moonwell Oracle" & vbLf & "Ritual Monster (Spellcaster / LIGHT", pages(5))
    End Sub

    ''' <summary>
    ''' Offline, the card workspace's print icon prints the card with the rulings stored for it, and
    ''' the set workspace's prints the set's checklist.
    ''' </summary>
    <Fact>
    Public Sub QuickPrintIcons_Offline_PrintTheCardWithItsStoredRulings_AndTheSetsChecklist()
        Dim pages As String()
        Using data As New CUserData()
            ' The rulings file is stamped now, so at start-up the stored rulings are within their
            ' five days and are not deleted; the expiry test stamps them six days back.
            Dim stored As brinonex.datafile.rulings.yugioh.CRulings = brinonex.datafile.rulings.yugioh.CRulingsFile.Open(CDataFileManager.RulingsFileName, True)
            stored.Timestamp = Date.Now
            stored.SetRulings(m_db.LookupCardID("Quiet Harvest"), New ArrayList({"A ruling kept on this computer."}))
            stored.Dispose()
            ' Offline (RunMain True) the card's print icon can only use the stored ruling, and two
            ' prints are expected: the card, then the first set's checklist.
            pages = Printed(2, Sub() RunMain(True, Sub(form)
                                                       Dim tree As TreeView = Part(Of TreeView)(Part(Of CCardSetTreeView)(form, "m_setTreeView"), "m_treeView")
                                                       ClickCard(form, "Quiet Harvest")
                                                       Raise(Part(Of Control)(Part(Of CCardWorkspace)(form, "m_cardWorkspace"), "m_printBox"), "OnClick", EventArgs.Empty)
                                                       Part(Of TabControl)(form, "m_cardListTabs").SelectedIndex = 1
                                                       ClickNode(tree, tree.Nodes(0))
                                                       Raise(Part(Of Control)(Part(Of CSetWorkspace)(form, "m_setWorkspace"), "m_printBox"), "OnClick", EventArgs.Empty)
                                                   End Sub))
        End Using

        Assert.Contains("Quiet Harvest" & vbLf & "Normal Spell", pages(0))
        Assert.Contains(CGlobals.BulletChar & " A ruling kept on this computer.", pages(0))
        Assert.Contains("Ember Vault" & vbLf & "EMB / 7 Cards", pages(1))
    End Sub

    ''' <summary>
    ''' File > Page Setup and the print dialog's Setup... keep what they set, and the next print
    ''' takes it: the page turned, the text set at the margins.
    ''' </summary>
    <Fact>
    Public Sub PageSetup_FromTheMenuAndThePrintDialog_IsKeptAndPrinted()
        ' kept is read inside the run from a new COptions, so it holds what was saved for the next
        ' start rather than the live settings.
        Dim kept As CPrintOptions = Nothing
        ' setups counts Page Setup dialogs (the menu's, then the print dialog's Setup...), and
        ' printing makes the handler drive only the first print dialog it sees.
        Dim setups As Integer = 0, printing As Boolean
        Dim setup As PageSetupDialog = Nothing
        Dim page As String
        Dim margin As Action(Of String, Double) =
            Sub(box, inches)
                ' The dialog's text boxes take millimeters or inches by locale; 2 inches becomes
                ' 50.8 mm, written in the current culture so that the dialog parses the decimal
                ' separator.
                Dim metric As Boolean = Part(Of Control)(setup, "groupbox_margin").Text.Contains("millimeters")
                Part(Of TextBox)(setup, box).Text = If(metric, inches * 25.4, inches).ToString(Globalization.CultureInfo.CurrentCulture)
            End Sub
        page = Printed(1, Sub() RunMain(True, Sub(form)
                                                      Dim tree As TreeView = Part(Of TreeView)(Part(Of CCardSetTreeView)(form, "m_setTreeView"), "m_treeView")
                                                      setup = Part(Of PageSetupDialog)(form, "m_pageSetup")
                                                      Part(Of MenuItem)(form, "m_filePageSetup").PerformClick()
                                                      Part(Of TabControl)(form, "m_cardListTabs").SelectedIndex = 1
                                                      ClickNode(tree, tree.Nodes(0))
                                                      Part(Of MenuItem)(form, "m_filePrint").PerformClick()
                                                      ' as the next start reads them
                                                      kept = New COptions().Print
                                                  End Sub,
                                            Sub(dialog)
                                                If dialog.Text = "Page Setup" Then
                                                    setups += 1
                                                    If setups = 1 Then
                                                        ' The first setup, from the menu, turns the page to
                                                        ' landscape with a 2 inch left margin; the second,
                                                        ' from the print dialog, only sets a 3 inch top
                                                        ' margin.
                                                        Part(Of RadioButton)(setup, "radio_landscape").Checked = True
                                                        margin("textbox_left", 2)
                                                    Else
                                                        margin("textbox_top", 3)
                                                    End If
                                                    Part(Of Button)(setup, "button_ok").PerformClick()
                                                ElseIf TypeOf dialog Is CPrintDialog AndAlso Not printing Then
                                                    printing = True
                                                    Part(Of RadioButton)(dialog, "m_setChecklist").PerformClick()
                                                    ' setup is re-pointed at the print dialog's own
                                                    ' PageSetupDialog before Setup... is clicked, so
                                                    ' margin fills that dialog's boxes.
                                                    setup = Part(Of PageSetupDialog)(dialog, "m_pageSetupDialog")
                                                    Part(Of Button)(dialog, "m_setup").PerformClick()
                                                    Part(Of Button)(dialog, "m_ok").PerformClick()
                                                End If
                                            End Sub), "-bbox")(0)

        Assert.Equal(2, setups)
        Assert.True(kept.PageSettings.Landscape)
        ' Margins are kept in hundredths of an inch: 2 inches is 200 and 3 inches is 300, so both
        ' setups were kept.
        Assert.Equal(New Point(200, 300), New Point(kept.PageSettings.Margins.Left, kept.PageSettings.Margins.Top))
        ' in points: the page is wider than high, and the set's name starts at the margins
        Dim size As Match = Regex.Match(page, "<page width=""([\d.]+)"" height=""([\d.]+)""")
        ' The text comes back with "-bbox" as markup giving page sizes and word boxes in points;
        ' the set's name begins with the word "Ember".
        Dim first As Match = Regex.Match(page, "<word xMin=""([\d.]+)"" yMin=""([\d.]+)""[^>]*>Ember</word>")
        ' In landscape the page width exceeds its height.
        Assert.True(CDbl(size.Groups(1).Value) > CDbl(size.Groups(2).Value), size.Value)
        ' At 72 points per inch, the 2 inch left margin is 144 points; the range allows for the
        ' glyph's side bearing.
        Assert.InRange(CDbl(first.Groups(1).Value), 144, 147)
        ' The 3 inch top margin is 216 points; the range allows for the space above the first
        ' line's glyphs.
        Assert.InRange(CDbl(first.Groups(2).Value), 216, 222)
    End Sub

    ''' <summary>
    ''' The restriction list's Print button prints the list shown, each level with its cards, the
    ''' page count shown from the UI thread; unbound, the list has nothing to print.
    ''' </summary>
    <Fact>
    Public Sub RestrictionList_Print_PrintsTheListShown()
        ' watched hooks the first print controller only once; offThread becomes true if its page
        ' number text ever changes while InvokeRequired is true.
        Dim watched, offThread As Boolean
        Dim page As String = Printed(1, Sub() RunMain(True, Sub(form)
                                                                Part(Of MenuItem)(form, "m_toolsRestrictionList").PerformClick()
                                                                Dim resList As CRestrictionList = Part(Of CRestrictionList)(form, "m_resList")
                                                                ' The first click prints the list shown; after
                                                                ' Unbind the second click must print nothing, so
                                                                ' Printed expects exactly one page.
                                                                Part(Of Button)(resList, "m_print").PerformClick()
                                                                resList.Unbind()
                                                                Part(Of Button)(resList, "m_print").PerformClick()
                                                            End Sub,
                                                      Sub(dialog)
                                                          If TypeOf dialog Is CPrintController AndAlso Not watched Then
                                                              watched = True
                                                              Dim number As Control = Part(Of Control)(dialog, "m_pageNumber")
                                                              AddHandler number.TextChanged, Sub() offThread = offThread OrElse number.InvokeRequired
                                                          End If
                                                      End Sub))(0)

        Assert.True(watched AndAlso Not offThread, "the page count was shown from the print thread")
        Assert.StartsWith("Open Format Restriction List" & vbLf, page)
        ' Each level heads its cards, each card is indented four spaces, and a blank line
        ' separates the levels.
        Assert.Contains("Forbidden Cards" & vbLf & "    Stormcrown Hydra" & vbLf & vbLf & "Limited Cards" & vbLf & "    Obsidian Reaper" & vbLf & vbLf &
                        "Semi-Limited Cards" & vbLf & "    Hidden Snare" & vbLf & "    Quiet Harvest" & vbLf, page)
    End Sub
End Class
