Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports Ronin
Imports ZalreNo.Application.Controls
Imports ZalreNo.Application.Databases.Yugioh

''' <summary>
''' The browsing and filtering jobs of the main window, run offline through CMain.Main with the
''' sample Card Registry and driven through the program's own controls, menus and keys.
''' </summary>
Public Class BrowseTests

    ''' <summary>
    ''' Entering a name in the write-in box selects it in the list and shows it in the card
    ''' workspace. A descending sort and a copy from the context menu then work on the list as it is
    ''' shown.
    ''' </summary>
    <Fact>
    Public Sub CardsTab_SuggestsSelectsSortsAndCopiesTheList()
        RunMain(True, Sub(form)
                    Dim cards As CCardListView = Part(Of CCardListView)(form, "m_cardListView")
                    Dim list As ListView = Part(Of ListView)(cards, "m_listView")
                    Dim writeIn As TextBox = Part(Of TextBox)(cards, "m_writeIn")
                    ' 21 is every card of the sample registry. No filter is on at start, and the
                    ' advanced-pane test's ' 21 cards' status after Reset counts the same total.
                    Assert.Equal(21, list.Items.Count)
                    Assert.Equal(AutoCompleteMode.SuggestAppend, writeIn.AutoCompleteMode)
                    ' The list is compared in its own order with the suggestions sorted by name.
                    ' So this holds only while the list starts in ascending name order and each
                    ' listed name is suggested once.
                    Assert.Equal(list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text), writeIn.AutoCompleteCustomSource.Cast(Of String)().OrderBy(Function(n) n))

                    ' The suggested name and Enter select the card in the list and the workspace.
                    Enter(writeIn, "Mossback Tortoise")
                    ' SelectedItems(0) throws when nothing is selected, so a name that matched no
                    ' card fails here.
                    Assert.Equal("Mossback Tortoise", list.SelectedItems(0).Text)
                    Dim workspace As CCardWorkspace = Part(Of CCardWorkspace)(form, "m_cardWorkspace")
                    ' Parent is checked as well as Visible: when a card opens, the set workspace
                    ' loses its parent, as the set test shows, so a workspace can be visible yet
                    ' off the form.
                    Assert.True(workspace.Visible AndAlso workspace.Parent IsNot Nothing)
                    Assert.Equal("Mossback Tortoise", Part(Of Control)(workspace, "m_name").Text)

                    ' After the descending sort the name last in alphabetical order comes first.
                    Part(Of MenuItem)(cards, "m_sortDescending").PerformClick()
                    Assert.Equal("Wandering Paper Crane", list.Items(0).Text)
                    Part(Of MenuItem)(cards, "m_contextCopy").PerformClick()
                    ' Copy writes one name per line in list order. Empty pieces, such as one after
                    ' a trailing newline, are dropped before the comparison.
                    Assert.Equal(list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text),
                                 Clipboard.GetText().Split(New String() {vbNewLine}, StringSplitOptions.RemoveEmptyEntries))
                End Sub)
    End Sub

    ''' <summary>
    ''' Exercises the set tab end to end: series in the tree, a series opened in the set workspace,
    ''' cards opened from either place, then reordering, expanding and collapsing the tree.
    ''' </summary>
    <Fact>
    Public Sub SetsTab_SeriesOpensItsCards_ACardOpensInTheWorkspace_SortExpandCollapse()
        RunMain(True, Sub(form)
                    ' Index 1 is the set tab, which holds the tree.
                    Part(Of TabControl)(form, "m_cardListTabs").SelectedIndex = 1
                    Dim sets As CCardSetTreeView = Part(Of CCardSetTreeView)(form, "m_setTreeView")
                    Dim tree As TreeView = Part(Of TreeView)(sets, "m_treeView")
                    ' Roots are series and children are prints. 7 + 8 + 7 = 22 prints for 21
                    ' cards, because Copperwing Drake is printed in two series, as the finder test
                    ' shows.
                    Assert.Equal(New String() {"Ember Vault:7", "Gloom Harbor:8", "Tidereach Chronicles:7"},
                                 tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text & ":" & n.Nodes.Count))

                    ' Node 1 is the middle series in the ascending order just checked.
                    ClickNode(tree, tree.Nodes(1))
                    Dim setSpace As CSetWorkspace = Part(Of CSetWorkspace)(form, "m_setWorkspace")
                    Dim cards As ListView = Part(Of ListView)(setSpace, "m_cardList")
                    Assert.True(setSpace.Visible AndAlso setSpace.Parent IsNot Nothing)
                    Assert.Equal("Gloom Harbor", Part(Of Control)(setSpace, "m_name").Text)
                    ' With no filter on, all eight prints are enabled; the advanced-pane test
                    ' greys out the ones filtered away.
                    Assert.Equal(8, cards.Items.Cast(Of ListViewItemEx)().Count(Function(i) i.Enabled))
                    ' Item 3 is the fourth print, GLM-004, so the set list is ordered by print
                    ' code.
                    Assert.Equal("GLM-004", cards.Items(3).Text)

                    ' Activating a card of the set, or a card of the tree, opens it in the card workspace.
                    cards.Items(3).Selected = True
                    ' OnItemActivate is raised as activating the list would raise it, so the item
                    ' selected just before is the one that opens.
                    Raise(cards, "OnItemActivate", EventArgs.Empty)
                    Dim workspace As CCardWorkspace = Part(Of CCardWorkspace)(form, "m_cardWorkspace")
                    ' Opening a card takes the set workspace off the form, so only one of the two
                    ' workspaces has a parent.
                    Assert.True(workspace.Parent IsNot Nothing AndAlso setSpace.Parent Is Nothing)
                    Assert.Equal("Inkblot Jester", Part(Of Control)(workspace, "m_name").Text)
                    ' Nodes(0).Nodes(1) is EMB-002, the second print of the first series. Clicking
                    ' a card node opens its card directly.
                    ClickNode(tree, tree.Nodes(0).Nodes(1))
                    Assert.Equal("Ashen Lantern Keeper", Part(Of Control)(workspace, "m_name").Text)

                    ' Both orders are reversed. Series run last to first, and so do prints within
                    ' a series, so Gloom Harbor keeps index 1 and GLM-008 becomes its first child.
                    Part(Of MenuItem)(sets, "m_sortSetsDescending").PerformClick()
                    Part(Of MenuItem)(sets, "m_sortCardsDescending").PerformClick()
                    Assert.Equal("Tidereach Chronicles", tree.Nodes(0).Text)
                    Assert.Equal("GLM-008 - Silent Refusal", tree.Nodes(1).Nodes(0).Text)
                    ' The selected node survives the re-sort and still points at the card clicked
                    ' before.
                    Assert.Equal("EMB-002 - Ashen Lantern Keeper", tree.SelectedNode.Text)
                    Part(Of MenuItem)(sets, "m_expandAll").PerformClick()
                    ' Only series nodes are checked, for expanding and for collapsing.
                    Assert.All(tree.Nodes.Cast(Of TreeNode)(), Sub(n) Assert.True(n.IsExpanded))
                    Part(Of MenuItem)(sets, "m_collapseAll").PerformClick()
                    Assert.All(tree.Nodes.Cast(Of TreeNode)(), Sub(n) Assert.False(n.IsExpanded))
                End Sub)
    End Sub

    ''' <summary>
    ''' Each family set through its control of the advanced pane narrows the card list, the set
    ''' tree and the set workspace (cards out of view greyed), the status bar counts it, and Reset
    ''' brings every card back. A card filtered out of view leaves the card workspace.
    ''' </summary>
    <Fact>
    Public Sub AdvancedPane_EachFilterFamily_NarrowsListTreeAndSetWorkspace_ResetRestores()
        RunMain(True, Sub(form)
                    Dim db As CDatabase = Part(Of CDatabase)(form, "m_dbs")
                    Dim adv As CAdvancedOptions = Part(Of CAdvancedOptions)(form, "m_advancedOptions")
                    Dim monsters As CAdvMonsters = Part(Of CAdvMonsters)(adv, "m_monsters")
                    Dim stats As CAdvStats = Part(Of CAdvStats)(monsters, "m_stats")
                    Dim cards As CCardListView = Part(Of CCardListView)(form, "m_cardListView")
                    Dim list As ListView = Part(Of ListView)(cards, "m_listView")
                    Dim tree As TreeView = Part(Of TreeView)(Part(Of CCardSetTreeView)(form, "m_setTreeView"), "m_treeView")
                    Dim setCards As ListView = Part(Of ListView)(Part(Of CSetWorkspace)(form, "m_setWorkspace"), "m_cardList")
                    Dim workspace As CCardWorkspace = Part(Of CCardWorkspace)(form, "m_cardWorkspace")
                    Dim status As StatusBar = Part(Of StatusBar)(form, "m_statusBar")
                    Dim tabs As TabControl = Part(Of TabControl)(form, "m_cardListTabs")

                    ' The pane opens through its caption. DoEvents lets the layout run before the
                    ' panel's visibility is read.
                    Part(Of TaskPaneCaption)(form, "m_advCaption").Expand()
                    Application.DoEvents()
                    Assert.True(Part(Of Control)(form, "m_advPanel").Visible)
                    ' Level starts at '='. Any other comparison is picked explicitly, as the stats
                    ' step does for attack.
                    Assert.Equal("=", Part(Of ComboBox)(stats, "m_opLevel").Text)
                    ' A series is opened in the set workspace and then a card in the card
                    ' workspace. Each filter step can then check the set list's greying, and the
                    ' first step can check the card workspace closing.
                    tabs.SelectedIndex = 1
                    ClickNode(tree, tree.Nodes(1))
                    tabs.SelectedIndex = 0
                    Enter(Part(Of TextBox)(cards, "m_writeIn"), "Copperwing Drake")
                    Assert.True(workspace.Visible)

                    ' Each spec reads family:cards:prints[:kept]. For example, name:1:2 leaves one
                    ' card with two prints, and normal:18:18 hides the twice-printed card, 21-3
                    ' cards and 22-4 prints.
                    For Each spec As String In New String() {"normal:18:18", "traps group:18:19", "name:1:2", "stats:12:12",
                            "attributes:11:11:Dark", "types:12:12:Spellcaster", "spells:20:21", "traps:20:21"}
                        ' f(3) exists only for attributes and types; the other specs have three
                        ' fields.
                        Dim f As String() = spec.Split(":"c)
                        Select Case f(0)
                            Case "normal" : Part(Of CheckBox)(monsters, "m_normal").Checked = False
                            Case "traps group" : Part(Of CheckGroupBox)(Part(Of CAdvTraps)(adv, "m_traps"), "m_groupBox").Checked = False
                            ' The name is typed in upper case and one card is still expected, so
                            ' the name match ignores case.
                            Case "name" : Enter(Part(Of TextBox)(adv, "m_nameContains"), "DRAKE")
                            Case "stats"
                                ' The operator is picked by index 3, so this step depends on the
                                ' combo's item order, not its text.
                                Part(Of ComboBox)(stats, "m_opAttack").SelectedIndex = 3
                                Enter(Part(Of TextBox)(stats, "m_attack"), "2400")
                            Case "attributes", "types"
                                ' The picker's field name is built from the spec's family,
                                ' m_attributes or m_types. Every item except the kept one is
                                ' unchecked.
                                For Each item As ListViewItem In Part(Of ListView)(Part(Of Control)(monsters, "m_" & f(0)), "m_listView").Items
                                    If item.Text <> f(3) Then item.Checked = False
                                Next
                            Case "spells" : Part(Of CheckBox)(Part(Of CAdvSpells)(adv, "m_spells"), "m_equip").Checked = False
                            Case "traps" : Part(Of CheckBox)(Part(Of CAdvTraps)(adv, "m_traps"), "m_counter").Checked = False
                        End Select
                        ' DoEvents lets the filter change reach the list, tree and status bar
                        ' before they are read.
                        Application.DoEvents()
                        ' Assert.True with a message names the family and the count actually
                        ' listed, which matters inside a loop.
                        Assert.True(CInt(f(1)) = list.Items.Count, f(0) & ": " & list.Items.Count & " cards listed")
                        ' Both status texts start with a space: this one while a filter is on, '
                        ' 21 cards' after Reset.
                        Assert.Equal(" Filters active. " & f(1) & " of 21 cards displayed", status.Text)
                        ' Only prints are summed, so a series left with no print adds zero.
                        Assert.Equal(CInt(f(2)), tree.Nodes.Cast(Of TreeNode)().Sum(Function(n) n.Nodes.Count))
                        For Each item As ListViewItemEx In setCards.Items
                            ' The set list keeps every print of the opened series. Each print's
                            ' enabled state and grey text must both match the views' visibility
                            ' for its card.
                            Dim shown As Boolean = db.ApplicationViews.IsCardVisible(CType(item.Tag, Guid))
                            Assert.True(shown = item.Enabled AndAlso shown = (item.ForeColor <> Drawing.SystemColors.GrayText), f(0) & ": " & item.SubItems(1).Text)
                        Next
                        ' Only the first step checks this: it is the step that filters out the
                        ' card opened before the loop.
                        If f(0) = "normal" Then Assert.False(workspace.Visible)
                        ' Reset after every step measures each family against all 21 cards, not
                        ' against the previous step's result.
                        Part(Of Button)(adv, "m_reset").PerformClick()
                        Application.DoEvents()
                        Assert.Equal(21, list.Items.Count)
                        Assert.Equal(" 21 cards", status.Text)
                    Next
                    ' After the last Reset all eight prints of the opened series are enabled
                    ' again.
                    Assert.Equal(8, setCards.Items.Cast(Of ListViewItemEx)().Count(Function(i) i.Enabled))

                    ' Bound again, a check reaches its filter once.
                    adv.Unbind()
                    ' Binding again must not add a second set of handlers. One toggle in each of
                    ' two pickers must raise FilterChanged once each, 2 and not 4.
                    adv.Bind(db)
                    Dim changes As Integer = 0
                    AddHandler db.Filters.MonsterCards.Types.FilterChanged, Sub() changes += 1
                    AddHandler db.Filters.MonsterCards.Attributes.FilterChanged, Sub() changes += 1
                    For Each family As String In {"m_types", "m_attributes"}
                        ' Item 0 is toggled rather than set, so a change happens whatever its
                        ' current state.
                        With Part(Of ListView)(Part(Of Control)(monsters, family), "m_listView").Items(0)
                            .Checked = Not .Checked
                        End With
                    Next
                    Assert.Equal(2, changes)
                End Sub)
    End Sub

    ''' <summary>
    ''' The text is escaped once, where the filter is built, so an apostrophe finds the cards holding it.
    ''' </summary>
    <Fact>
    Public Sub AdvancedPane_TextWithAnApostrophe_FindsTheCardsHoldingIt()
        ' The pane is bound to a registry without the main window, so the text filter alone
        ' decides what the card view holds.
        Dim db As CDatabase = OpenRegistry()
        Using adv As New CAdvancedOptions()
            adv.Bind(db)
            Enter(Part(Of TextBox)(adv, "m_textContains"), "owner's")
            ' The names are sorted before comparing, so the view's own order plays no part.
            Assert.Equal(New String() {"Sudden Gale", "Wandering Paper Crane"},
                         db.ApplicationViews.Card.Cast(Of DataRow)().Select(Function(r) CStr(r("name"))).OrderBy(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub CardFinder_FindsByName_FollowsTheSelection_StaysOnTop_ReopensWhereItWas()
        RunMain(True, Sub(form)
                    Dim finder As CCardFinder = Part(Of CCardFinder)(form, "m_cardFinder")
                    ' Ctrl+F is passed to the form's protected ProcessCmdKey through reflection,
                    ' as a key press would reach it. The message itself is empty.
                    GetType(Form).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, New Object() {New Message(), Keys.Control Or Keys.F})
                    Application.DoEvents()
                    Assert.True(finder.Visible AndAlso Part(Of MenuItem)(form, "m_toolsFinder").Checked)

                    ' found renders the finder as 'name: series print, ...' and takes only the
                    ' first child of each series node.
                    Dim found As Func(Of String) = Function() Part(Of Control)(finder, "m_name").Text & ": " & String.Join(", ",
                        Part(Of TreeView)(finder, "m_treeView").Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text & " " & n.Nodes(0).Text))
                    Enter(Part(Of TextBox)(finder, "m_writeIn"), "Copperwing Drake")
                    ' The drake is printed in two series, one node each.
                    Assert.Equal("Copperwing Drake: Ember Vault EMB-001 [Common], Tidereach Chronicles TDR-001 [Common]", found())

                    ' A card with no prints shows none, not the last card's.
                    Dim cards As DataTable = Part(Of CDatabase)(form, "m_dbs").Tables.Card
                    ' The new row copies the first card but has a fresh id and name, so it has no
                    ' prints. The finder must clear the previous card's prints.
                    Dim unprinted As DataRow = cards.NewRow()
                    unprinted.ItemArray = cards.Rows(0).ItemArray
                    unprinted("cardid") = Guid.NewGuid()
                    unprinted("name") = "Unprinted Card"
                    cards.Rows.Add(unprinted)
                    finder.Synchronize(CType(unprinted("cardid"), Guid))
                    Assert.Equal("Unprinted Card: ", found())

                    ' Sync follows the card selected in the main window, until it is turned off.
                    Dim writeIn As TextBox = Part(Of TextBox)(Part(Of CCardListView)(form, "m_cardListView"), "m_writeIn")
                    Enter(writeIn, "Mossback Tortoise")
                    Assert.Equal("Mossback Tortoise: Tidereach Chronicles TDR-002 [Rare]", found())
                    ' The click turns sync off, so the next selection leaves the finder on the
                    ' tortoise.
                    Part(Of MenuItem)(finder, "m_optionsSync").PerformClick()
                    Enter(writeIn, "Sudden Gale")
                    Assert.StartsWith("Mossback Tortoise:", found())
                    Part(Of MenuItem)(finder, "m_optionsTopMost").PerformClick()
                    Assert.True(finder.TopMost)

                    ' Closing hides it; the tray menu shows it again where it was.
                    Dim where As Drawing.Point = finder.Location
                    ' Close only hides the finder: afterwards it is neither disposed nor checked
                    ' in the tools menu. The same instance then reopens at its saved location.
                    finder.Close()
                    Application.DoEvents()
                    Assert.False(finder.Visible OrElse finder.IsDisposed OrElse Part(Of MenuItem)(form, "m_toolsFinder").Checked)
                    Part(Of MenuItem)(form, "m_contextFinder").PerformClick()
                    Application.DoEvents()
                    Assert.True(finder.Visible)
                    Assert.Equal(where, finder.Location)
                End Sub)
    End Sub

    <Fact>
    Public Sub RestrictionList_ListsByDate_OneTabPerFormat_GroupedByRestriction_ClosesAndReopens()
        RunMain(True, Sub(form)
                    ' shown flattens each tab into its title followed by one 'group: card, card'
                    ' line per group. Single() requires exactly one TreeView per tab.
                    Dim shown As Func(Of String()) = _
                        Function() Part(Of TabControl)(Part(Of CRestrictionList)(form, "m_resList"), "m_tabs").TabPages.Cast(Of TabPage)().SelectMany(
                            Function(t) New String() {t.Text}.Concat(t.Controls.OfType(Of TreeView)().Single().Nodes.Cast(Of TreeNode)().Select(
                                Function(n) n.Text & ": " & String.Join(", ", n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text))))).ToArray()
                    Part(Of MenuItem)(form, "m_toolsRestrictionList").PerformClick()
                    Application.DoEvents()
                    Dim resList As CRestrictionList = Part(Of CRestrictionList)(form, "m_resList")
                    Dim dates As ComboBox = Part(Of ComboBox)(resList, "m_dropDown")
                    Assert.True(resList.Visible)
                    ' The newer list is first in the drop-down and is the one shown on opening.
                    Assert.Equal(New String() {"List effective October 1, 2005", "List effective April 1, 2005"}, dates.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
                    Assert.Equal(New String() {"Open Format", "Forbidden Cards: Stormcrown Hydra", "Limited Cards: Obsidian Reaper",
                                               "Semi-Limited Cards: Hidden Snare, Quiet Harvest"}, shown())
                    ' Choosing the older list replaces the tab with its own format and groups.
                    dates.SelectedIndex = 1
                    Assert.Equal(New String() {"Standard Format", "Forbidden Cards: Obsidian Reaper", "Limited Cards: Silent Refusal, Sudden Gale",
                                               "Semi-Limited Cards: Ashen Lantern Keeper"}, shown())

                    Part(Of Button)(resList, "m_close").PerformClick()
                    Application.DoEvents()
                    ' Unlike the finder, closing disposes the restriction list and clears the
                    ' form's field, so the tray menu builds a new one.
                    Assert.True(resList.IsDisposed AndAlso Part(Of CRestrictionList)(form, "m_resList") Is Nothing)
                    Assert.False(Part(Of MenuItem)(form, "m_toolsRestrictionList").Checked)
                    Part(Of MenuItem)(form, "m_contextResList").PerformClick()
                    Application.DoEvents()
                    Assert.True(Part(Of CRestrictionList)(form, "m_resList").Visible)
                    ' Four lines are one tab title and three groups.
                    Assert.Equal(4, shown().Length)
                End Sub)
    End Sub
End Class
