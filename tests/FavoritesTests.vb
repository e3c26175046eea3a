Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports Ronin

''' <summary>
''' The favorites jobs of the main window, run offline through CMain.Main and driven through the
''' favorites tree, its menu items and dialogs. Each test has its own favorites file: the program
''' keeps it under the user's data folder, here a fresh one (XDG_DATA_HOME under Mono).
''' </summary>
Public Class FavoritesTests
    Implements IDisposable

    Private ReadOnly m_data As New CUserData()
    ''' <summary>Error boxes shown meanwhile; every window but the folder dialogs is closed.</summary>
    Private ReadOnly m_errors As New List(Of String)
    Private m_folderName As String

    Public Sub Dispose() Implements IDisposable.Dispose
        m_data.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the program; the new and rename folder dialogs get m_folderName and OK.
    ''' </summary>
    Private Sub Run(ByVal job As Action(Of CMainForm, CFavoritesBrowser, TreeView))
        RunMain(True, Sub(form)
                          Part(Of TabControl)(form, "m_cardListTabs").SelectedIndex = 2
                          Dim browser As CFavoritesBrowser = Part(Of CFavoritesBrowser)(form, "m_favoritesBrowser")
                          job(form, browser, Part(Of TreeView)(browser, "m_treeView"))
                      End Sub,
                Sub(dlg)
                    If TypeOf dlg Is CFavNewFolder OrElse TypeOf dlg Is CFavRenameFolder Then
                        Part(Of TextBox)(dlg, "m_folderName").Text = m_folderName
                        Part(Of Button)(dlg, "m_ok").PerformClick()
                    Else
                        If dlg.Text.Contains("Error") Then m_errors.Add(dlg.Text)
                        dlg.Close()
                    End If
                End Sub)
        Assert.Empty(m_errors)
    End Sub

    ''' <summary>
    ''' The folders, and the cards of the open one: "Folder: card, card~" (~ greyed).
    ''' </summary>
    Private Shared Function Shown(ByVal tree As TreeView) As String
        Return String.Join(" | ", tree.Nodes.Cast(Of TreeNode)().Select(
            Function(f) f.Text & If(f.IsExpanded AndAlso f.Nodes.Count > 0, ": " & String.Join(", ", f.Nodes.Cast(Of CFavCardNode)().Select(
                Function(c) c.Text & If(c.ForeColor = Drawing.SystemColors.GrayText, "~", ""))), "")))
    End Function

    Private Shared Function Node(ByVal tree As TreeView, ByVal path As String) As TreeNode
        Return tree.Nodes.Cast(Of TreeNode)().SelectMany(Function(f) {f}.Concat(f.Nodes.Cast(Of TreeNode)())).Single(Function(n) n.FullPath = path)
    End Function

    ''' <summary>
    ''' Shows the card in the card workspace and clicks its "add to favorites" link.
    ''' </summary>
    Private Shared Sub AddShown(ByVal form As CMainForm, ByVal name As String)
        Enter(Part(Of TextBox)(Part(Of CCardListView)(form, "m_cardListView"), "m_writeIn"), name)
        Raise(Part(Of LinkLabel)(Part(Of CCardWorkspace)(form, "m_cardWorkspace"), "m_addFavorite"), "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' A menu item of the node's context menu, as the tree's right click leaves it to its items.
    ''' </summary>
    Private Sub Choose(ByVal browser As CFavoritesBrowser, ByVal node As TreeNode, ByVal item As String, Optional ByVal name As String = Nothing)
        m_folderName = name
        GetType(CFavoritesBrowser).GetField("m_contextNode", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(browser, node)
        Part(Of MenuItem)(browser, item).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Cards added from the card workspace's link go to the default folder; a new folder takes a
    ''' card dragged onto it; after a restart a click opens a folder (closing the other) and a click
    ''' on a card opens it in the card workspace.
    ''' </summary>
    <Fact>
    Public Sub AddNewFolderAndDrag_SurviveARestart_AClickOpensFolderAndCard()
        Run(Sub(form, browser, tree)
                AddShown(form, "Mossback Tortoise")
                AddShown(form, "Copperwing Drake")
                Assert.Equal("My Favorites: Copperwing Drake, Mossback Tortoise", Shown(tree))

                Choose(browser, Nothing, "m_contextAddFolder", "Decks")
                ClickNode(tree, Node(tree, "My Favorites"))
                Dim card As TreeNode = Node(tree, "My Favorites\Mossback Tortoise")
                Dim drop As Drawing.Point = tree.PointToScreen(Node(tree, "Decks").Bounds.Location + New Drawing.Size(2, 2))
                Dim drag As New DragEventArgs(New DataObject(card), 0, drop.X, drop.Y, DragDropEffects.Move, DragDropEffects.None)
                Raise(tree, "OnDragOver", drag)
                Assert.Equal(DragDropEffects.Move, drag.Effect)
                Raise(tree, "OnDragDrop", drag)
                Assert.Equal("Decks | My Favorites: Copperwing Drake", Shown(tree))
            End Sub)

        Run(Sub(form, browser, tree)
                Assert.Equal("Decks | My Favorites", Shown(tree))
                ClickNode(tree, Node(tree, "Decks"))
                Assert.Equal("Decks: Mossback Tortoise | My Favorites", Shown(tree))
                ClickNode(tree, Node(tree, "Decks\Mossback Tortoise"))
                Dim workspace As CCardWorkspace = Part(Of CCardWorkspace)(form, "m_cardWorkspace")
                Assert.True(workspace.Visible)
                Assert.Equal("Mossback Tortoise", Part(Of Control)(workspace, "m_name").Text)
                ClickNode(tree, Node(tree, "My Favorites"))
                Assert.Equal("Decks | My Favorites: Copperwing Drake", Shown(tree))
            End Sub)
    End Sub

    ''' <summary>
    ''' The folder and card menus: rename (the cards follow), sort folders and cards both ways,
    ''' remove a card, set the default folder (the workspace adds there), remove a folder.
    ''' </summary>
    <Fact>
    Public Sub Menus_RenameSortRemoveCard_SetDefault_RemoveFolder()
        Run(Sub(form, browser, tree)
                For Each name As String In {"Sudden Gale", "Copperwing Drake", "Mossback Tortoise"}
                    AddShown(form, name)
                Next
                Choose(browser, Nothing, "m_contextAddFolder", "Zoo")
                Choose(browser, Node(tree, "My Favorites"), "m_folderContextRename", "Decks")
                ClickNode(tree, Node(tree, "Decks"))
                Assert.Equal("Decks: Copperwing Drake, Mossback Tortoise, Sudden Gale | Zoo", Shown(tree))
                Choose(browser, Nothing, "m_contextSortFoldersDescending")
                Choose(browser, Nothing, "m_contextSortCardsDescending")
                Assert.Equal("Zoo | Decks: Sudden Gale, Mossback Tortoise, Copperwing Drake", Shown(tree))
                Choose(browser, Nothing, "m_contextSortFoldersAscending")
                Choose(browser, Nothing, "m_contextSortCardsAscending")
                Choose(browser, Node(tree, "Decks\Mossback Tortoise"), "m_cardContextDelete")
                Assert.Equal("Decks: Copperwing Drake, Sudden Gale | Zoo", Shown(tree))

                Choose(browser, Node(tree, "Zoo"), "m_folderContextDefault")
                AddShown(form, "Hidden Snare")
                Assert.Equal("Decks | Zoo: Hidden Snare", Shown(tree))
                Choose(browser, Node(tree, "Decks"), "m_folderContextDelete")
                Assert.Equal("Zoo: Hidden Snare", Shown(tree))
            End Sub)
    End Sub

    ''' <summary>
    ''' A card the filters hide stays in its folder greyed, and a click does not open it.
    ''' </summary>
    <Fact>
    Public Sub CardsHiddenByFilters_ShowGreyed_AndDoNotOpen()
        Run(Sub(form, browser, tree)
                Dim adv As CAdvancedOptions = Part(Of CAdvancedOptions)(form, "m_advancedOptions")
                Dim workspace As CCardWorkspace = Part(Of CCardWorkspace)(form, "m_cardWorkspace")
                AddShown(form, "Copperwing Drake")
                AddShown(form, "Mossback Tortoise")
                Part(Of ZalreNo.Application.Controls.TaskPaneCaption)(form, "m_advCaption").Expand()
                Enter(Part(Of TextBox)(adv, "m_nameContains"), "DRAKE")
                Assert.Equal("My Favorites: Copperwing Drake, Mossback Tortoise~", Shown(tree))
                Assert.False(workspace.Visible)
                ClickNode(tree, Node(tree, "My Favorites\Mossback Tortoise"))
                Assert.False(workspace.Visible)
                ClickNode(tree, Node(tree, "My Favorites\Copperwing Drake"))
                Assert.Equal("Copperwing Drake", Part(Of Control)(workspace, "m_name").Text)
                Part(Of Button)(adv, "m_reset").PerformClick()
                Application.DoEvents()
                Assert.Equal("My Favorites: Copperwing Drake, Mossback Tortoise", Shown(tree))
            End Sub)
    End Sub
End Class
