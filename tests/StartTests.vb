Imports System.Windows.Forms
Imports Xunit
Imports Ronin

Public Class StartTests
    ''' <summary>
    ''' CMain.Main, offline, as far as the main window's loop: the window it runs is bound to the
    ''' Card Registry, lists its cards and sets, and the favorites file is open.
    ''' </summary>
    <Fact>
    Public Sub Main_OpensTheMainWindow_BoundToTheRegistry()
        RunMain(True, Sub(form)
                          Assert.Equal(" 21 cards", Part(Of StatusBar)(form, "m_statusBar").Text)
                          Assert.Equal(21, Part(Of ListView)(Part(Of CCardListView)(form, "m_cardListView"), "m_listView").Items.Count)
                          Assert.Equal(3, Part(Of TreeView)(Part(Of CCardSetTreeView)(form, "m_setTreeView"), "m_treeView").Nodes.Count)
                          Assert.True(CGlobals.Favorites.Contains("My Favorites"))
                      End Sub)
    End Sub
End Class
