Option Explicit On
Option Strict On

Partial Class CCardSetTreeView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Internally Managed Windows Components "
    Friend WithEvents m_treeView As CCardSetTreeView.SetTreeView
    Friend WithEvents m_contextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents m_sortSetsMenu As System.Windows.Forms.MenuItem
    Friend WithEvents m_sortSetsAscending As System.Windows.Forms.MenuItem
    Friend WithEvents m_sortSetsDescending As System.Windows.Forms.MenuItem
    Friend WithEvents m_sortCardsMenu As System.Windows.Forms.MenuItem
    Friend WithEvents m_sortCardsAscending As System.Windows.Forms.MenuItem
    Friend WithEvents m_sortCardsDescending As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents m_collapseAll As System.Windows.Forms.MenuItem
    Friend WithEvents m_expandAll As System.Windows.Forms.MenuItem
#End Region

#Region " Component Designer Generated Code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.m_treeView = New CCardSetTreeView.SetTreeView
        Me.m_contextMenu = New System.Windows.Forms.ContextMenu
        Me.m_expandAll = New System.Windows.Forms.MenuItem
        Me.m_collapseAll = New System.Windows.Forms.MenuItem
        Me.m_menuSep1 = New System.Windows.Forms.MenuItem
        Me.m_sortSetsMenu = New System.Windows.Forms.MenuItem
        Me.m_sortSetsAscending = New System.Windows.Forms.MenuItem
        Me.m_sortSetsDescending = New System.Windows.Forms.MenuItem
        Me.m_sortCardsMenu = New System.Windows.Forms.MenuItem
        Me.m_sortCardsAscending = New System.Windows.Forms.MenuItem
        Me.m_sortCardsDescending = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'm_treeView
        '
        Me.m_treeView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.m_treeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_treeView.FullRowSelect = True
        Me.m_treeView.HideSelection = False
        Me.m_treeView.ImageIndex = -1
        Me.m_treeView.Location = New System.Drawing.Point(0, 0)
        Me.m_treeView.Name = "m_treeView"
        Me.m_treeView.SelectedImageIndex = -1
        Me.m_treeView.Size = New System.Drawing.Size(236, 324)
        Me.m_treeView.TabIndex = 0
        '
        'm_contextMenu
        '
        Me.m_contextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_expandAll, Me.m_collapseAll, Me.m_menuSep1, Me.m_sortSetsMenu, Me.m_sortCardsMenu})
        '
        'm_expandAll
        '
        Me.m_expandAll.Index = 0
        Me.m_expandAll.Text = "&Expand All"
        '
        'm_collapseAll
        '
        Me.m_collapseAll.Index = 1
        Me.m_collapseAll.Text = "&Collapse All"
        '
        'm_menuSep1
        '
        Me.m_menuSep1.Index = 2
        Me.m_menuSep1.Text = "-"
        '
        'm_sortSetsMenu
        '
        Me.m_sortSetsMenu.Index = 3
        Me.m_sortSetsMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_sortSetsAscending, Me.m_sortSetsDescending})
        Me.m_sortSetsMenu.Text = "&Sort Sets"
        '
        'm_sortSetsAscending
        '
        Me.m_sortSetsAscending.Checked = True
        Me.m_sortSetsAscending.Index = 0
        Me.m_sortSetsAscending.RadioCheck = True
        Me.m_sortSetsAscending.Text = "&Ascending"
        '
        'm_sortSetsDescending
        '
        Me.m_sortSetsDescending.Index = 1
        Me.m_sortSetsDescending.RadioCheck = True
        Me.m_sortSetsDescending.Text = "&Descending"
        '
        'm_sortCardsMenu
        '
        Me.m_sortCardsMenu.Index = 4
        Me.m_sortCardsMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_sortCardsAscending, Me.m_sortCardsDescending})
        Me.m_sortCardsMenu.Text = "&Sort Cards"
        '
        'm_sortCardsAscending
        '
        Me.m_sortCardsAscending.Checked = True
        Me.m_sortCardsAscending.Index = 0
        Me.m_sortCardsAscending.RadioCheck = True
        Me.m_sortCardsAscending.Text = "&Ascending"
        '
        'm_sortCardsDescending
        '
        Me.m_sortCardsDescending.Index = 1
        Me.m_sortCardsDescending.RadioCheck = True
        Me.m_sortCardsDescending.Text = "&Descending"
        '
        'CCardSetTreeView
        '
        Me.ContextMenu = Me.m_contextMenu
        Me.Controls.Add(Me.m_treeView)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CCardSetTreeView"
        Me.Size = New System.Drawing.Size(236, 324)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
