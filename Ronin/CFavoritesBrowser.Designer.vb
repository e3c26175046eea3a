Partial Public Class CFavoritesBrowser
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents m_treeView As CFavoritesBrowser.FavoritesTreeView
    Friend WithEvents m_treeImages As System.Windows.Forms.ImageList
    Friend WithEvents m_folderContext As System.Windows.Forms.ContextMenu
    Friend WithEvents m_cardContext As System.Windows.Forms.ContextMenu
    Friend WithEvents m_cardContextDelete As System.Windows.Forms.MenuItem
    Friend WithEvents m_folderContextDelete As System.Windows.Forms.MenuItem
    Friend WithEvents m_folderContextRename As System.Windows.Forms.MenuItem
    Friend WithEvents m_folderContextDefault As System.Windows.Forms.MenuItem
    Friend WithEvents m_context As System.Windows.Forms.ContextMenu
    Friend WithEvents m_contextAddFolder As System.Windows.Forms.MenuItem
    Friend WithEvents m_folderContextMenuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSortFolders As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSortCards As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSortCardsAscending As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSortCardsDescending As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSortFoldersAscending As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSortFoldersDescending As System.Windows.Forms.MenuItem

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CFavoritesBrowser))
        Me.m_treeView = New Ronin.CFavoritesBrowser.FavoritesTreeView()
        Me.m_treeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.m_context = New System.Windows.Forms.ContextMenu()
        Me.m_contextAddFolder = New System.Windows.Forms.MenuItem()
        Me.m_contextSep1 = New System.Windows.Forms.MenuItem()
        Me.m_contextSortFolders = New System.Windows.Forms.MenuItem()
        Me.m_contextSortFoldersAscending = New System.Windows.Forms.MenuItem()
        Me.m_contextSortFoldersDescending = New System.Windows.Forms.MenuItem()
        Me.m_contextSortCards = New System.Windows.Forms.MenuItem()
        Me.m_contextSortCardsAscending = New System.Windows.Forms.MenuItem()
        Me.m_contextSortCardsDescending = New System.Windows.Forms.MenuItem()
        Me.m_folderContext = New System.Windows.Forms.ContextMenu()
        Me.m_folderContextDelete = New System.Windows.Forms.MenuItem()
        Me.m_folderContextRename = New System.Windows.Forms.MenuItem()
        Me.m_folderContextMenuSep2 = New System.Windows.Forms.MenuItem()
        Me.m_folderContextDefault = New System.Windows.Forms.MenuItem()
        Me.m_cardContext = New System.Windows.Forms.ContextMenu()
        Me.m_cardContextDelete = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'm_treeView
        '
        Me.m_treeView.AllowDrop = True
        Me.m_treeView.BackColor = System.Drawing.SystemColors.Window
        Me.m_treeView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.m_treeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_treeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_treeView.HideSelection = False
        Me.m_treeView.ImageList = Me.m_treeImages
        Me.m_treeView.Location = New System.Drawing.Point(0, 0)
        Me.m_treeView.Name = "m_treeView"
        Me.m_treeView.ShowLines = False
        Me.m_treeView.ShowPlusMinus = False
        Me.m_treeView.ShowRootLines = False
        Me.m_treeView.Size = New System.Drawing.Size(376, 340)
        Me.m_treeView.TabIndex = 1
        '
        'm_treeImages
        '
        Me.m_treeImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.m_treeImages.ImageStream = CType(resources.GetObject("m_treeImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.m_treeImages.TransparentColor = System.Drawing.Color.Magenta
        '
        'm_context
        '
        Me.m_context.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_contextAddFolder, Me.m_contextSep1, Me.m_contextSortFolders, Me.m_contextSortCards})
        '
        'm_contextAddFolder
        '
        Me.m_contextAddFolder.Index = 0
        Me.m_contextAddFolder.Text = "&Add Folder..."
        '
        'm_contextSep1
        '
        Me.m_contextSep1.Index = 1
        Me.m_contextSep1.Text = "-"
        '
        'm_contextSortFolders
        '
        Me.m_contextSortFolders.Index = 2
        Me.m_contextSortFolders.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_contextSortFoldersAscending, Me.m_contextSortFoldersDescending})
        Me.m_contextSortFolders.Text = "Sort &Folders"
        '
        'm_contextSortFoldersAscending
        '
        Me.m_contextSortFoldersAscending.Checked = True
        Me.m_contextSortFoldersAscending.Index = 0
        Me.m_contextSortFoldersAscending.RadioCheck = True
        Me.m_contextSortFoldersAscending.Text = "&Ascending"
        '
        'm_contextSortFoldersDescending
        '
        Me.m_contextSortFoldersDescending.Index = 1
        Me.m_contextSortFoldersDescending.RadioCheck = True
        Me.m_contextSortFoldersDescending.Text = "&Descending"
        '
        'm_contextSortCards
        '
        Me.m_contextSortCards.Index = 3
        Me.m_contextSortCards.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_contextSortCardsAscending, Me.m_contextSortCardsDescending})
        Me.m_contextSortCards.Text = "Sort &Cards"
        '
        'm_contextSortCardsAscending
        '
        Me.m_contextSortCardsAscending.Checked = True
        Me.m_contextSortCardsAscending.Index = 0
        Me.m_contextSortCardsAscending.RadioCheck = True
        Me.m_contextSortCardsAscending.Text = "&Ascending"
        '
        'm_contextSortCardsDescending
        '
        Me.m_contextSortCardsDescending.Index = 1
        Me.m_contextSortCardsDescending.RadioCheck = True
        Me.m_contextSortCardsDescending.Text = "&Descending"
        '
        'm_folderContext
        '
        Me.m_folderContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_folderContextDelete, Me.m_folderContextRename, Me.m_folderContextMenuSep2, Me.m_folderContextDefault})
        '
        'm_folderContextDelete
        '
        Me.m_folderContextDelete.Index = 0
        Me.m_folderContextDelete.Text = "&Remove"
        '
        'm_folderContextRename
        '
        Me.m_folderContextRename.Index = 1
        Me.m_folderContextRename.Text = "Re&name..."
        '
        'm_folderContextMenuSep2
        '
        Me.m_folderContextMenuSep2.Index = 2
        Me.m_folderContextMenuSep2.Text = "-"
        '
        'm_folderContextDefault
        '
        Me.m_folderContextDefault.Index = 3
        Me.m_folderContextDefault.RadioCheck = True
        Me.m_folderContextDefault.Text = "Set as &Default"
        '
        'm_cardContext
        '
        Me.m_cardContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_cardContextDelete})
        '
        'm_cardContextDelete
        '
        Me.m_cardContextDelete.Index = 0
        Me.m_cardContextDelete.Text = "&Remove"
        '
        'CFavoritesBrowser
        '
        Me.Controls.Add(Me.m_treeView)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CFavoritesBrowser"
        Me.Size = New System.Drawing.Size(376, 340)
        Me.ResumeLayout(False)

    End Sub

End Class
