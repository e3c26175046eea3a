Imports ZalreNo.Application.Controls

Partial Class CMainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' Mono's NotifyIcon does not join the container it is given.
            m_notifyIcon.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents m_statusBar As CRoninStatusBar
    Friend WithEvents m_hsplit As NiceSplitter
    Friend WithEvents m_mainMenu As MainMenu
    Friend WithEvents m_fileMenu As MenuItem
    Friend WithEvents m_fileExit As MenuItem
    Friend WithEvents m_toolsMenu As MenuItem
    Friend WithEvents m_helpMenu As MenuItem
    Friend WithEvents m_helpAbout As MenuItem
    Friend WithEvents m_headerPanel As GradientPanel
    Friend WithEvents m_toolsOptions As MenuItem
    Friend WithEvents m_cardListView As CCardListView
    Friend WithEvents m_setTreeView As CCardSetTreeView
    Friend WithEvents m_cardListTabs As System.Windows.Forms.TabControl
    Friend WithEvents m_cardNamesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents m_cardSetsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents m_workspacePanel As GradientPanel
    Friend WithEvents m_leftPanel As GradientPanel
    Friend WithEvents m_advPanel As TaskPanePanel
    Friend WithEvents m_advCaption As TaskPaneCaption
    Friend WithEvents m_advancedOptions As CAdvancedOptions
    Friend WithEvents m_toolsMenuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents m_toolsRestrictionList As System.Windows.Forms.MenuItem
    Friend WithEvents m_favoritesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents m_favoritesBrowser As CFavoritesBrowser
    Friend WithEvents m_filePageSetup As System.Windows.Forms.MenuItem
    Friend WithEvents m_pageSetup As System.Windows.Forms.PageSetupDialog
    Friend WithEvents m_filePrint As System.Windows.Forms.MenuItem
    Friend WithEvents m_notifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents m_notifyContext As System.Windows.Forms.ContextMenu
    Friend WithEvents m_contextHideMin As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextOpen As System.Windows.Forms.MenuItem
    Friend WithEvents m_helpHelp As System.Windows.Forms.MenuItem
    Friend WithEvents m_helpContact As System.Windows.Forms.MenuItem
    Friend WithEvents m_helpMenuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents m_fileMenuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents m_fileMenuMode As System.Windows.Forms.MenuItem
    Friend WithEvents m_fileMenuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents m_toolsFinder As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextResList As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextFinder As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents m_offlineModeFlag As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.m_statusBar = New CRoninStatusBar
        Me.m_mainMenu = New System.Windows.Forms.MainMenu
        Me.m_fileMenu = New System.Windows.Forms.MenuItem
        Me.m_fileMenuMode = New System.Windows.Forms.MenuItem
        Me.m_fileMenuSep1 = New System.Windows.Forms.MenuItem
        Me.m_filePageSetup = New System.Windows.Forms.MenuItem
        Me.m_filePrint = New System.Windows.Forms.MenuItem
        Me.m_fileMenuSep2 = New System.Windows.Forms.MenuItem
        Me.m_fileExit = New System.Windows.Forms.MenuItem
        Me.m_toolsMenu = New System.Windows.Forms.MenuItem
        Me.m_toolsFinder = New System.Windows.Forms.MenuItem
        Me.m_toolsRestrictionList = New System.Windows.Forms.MenuItem
        Me.m_toolsMenuSep1 = New System.Windows.Forms.MenuItem
        Me.m_toolsOptions = New System.Windows.Forms.MenuItem
        Me.m_helpMenu = New System.Windows.Forms.MenuItem
        Me.m_helpHelp = New System.Windows.Forms.MenuItem
        Me.m_helpContact = New System.Windows.Forms.MenuItem
        Me.m_helpMenuSep1 = New System.Windows.Forms.MenuItem
        Me.m_helpAbout = New System.Windows.Forms.MenuItem
        Me.m_workspacePanel = New ZalreNo.Application.Controls.GradientPanel
        Me.m_advCaption = New ZalreNo.Application.Controls.TaskPaneCaption
        Me.m_leftPanel = New ZalreNo.Application.Controls.GradientPanel
        Me.m_cardListTabs = New System.Windows.Forms.TabControl
        Me.m_cardNamesTabPage = New System.Windows.Forms.TabPage
        Me.m_cardListView = New CCardListView
        Me.m_cardSetsTabPage = New System.Windows.Forms.TabPage
        Me.m_setTreeView = New CCardSetTreeView
        Me.m_favoritesTabPage = New System.Windows.Forms.TabPage
        Me.m_favoritesBrowser = New CFavoritesBrowser
        Me.m_hsplit = New ZalreNo.Application.Controls.NiceSplitter
        Me.m_headerPanel = New ZalreNo.Application.Controls.GradientPanel
        Me.m_advPanel = New ZalreNo.Application.Controls.TaskPanePanel
        Me.m_advancedOptions = New CAdvancedOptions
        Me.m_offlineModeFlag = New System.Windows.Forms.Label
        Me.m_pageSetup = New System.Windows.Forms.PageSetupDialog
        Me.m_notifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.m_notifyContext = New System.Windows.Forms.ContextMenu
        Me.m_contextFinder = New System.Windows.Forms.MenuItem
        Me.m_contextResList = New System.Windows.Forms.MenuItem
        Me.m_contextSep1 = New System.Windows.Forms.MenuItem
        Me.m_contextHideMin = New System.Windows.Forms.MenuItem
        Me.m_contextSep2 = New System.Windows.Forms.MenuItem
        Me.m_contextOpen = New System.Windows.Forms.MenuItem
        Me.m_leftPanel.SuspendLayout()
        Me.m_cardListTabs.SuspendLayout()
        Me.m_cardNamesTabPage.SuspendLayout()
        Me.m_cardSetsTabPage.SuspendLayout()
        Me.m_favoritesTabPage.SuspendLayout()
        Me.m_headerPanel.SuspendLayout()
        Me.m_advPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_statusBar
        '
        Me.m_statusBar.IndicatorVisible = True
        Me.m_statusBar.Location = New System.Drawing.Point(0, 488)
        Me.m_statusBar.Name = "m_statusBar"
        Me.m_statusBar.ShowPanels = True
        Me.m_statusBar.Size = New System.Drawing.Size(782, 22)
        Me.m_statusBar.TabIndex = 0
        '
        'm_mainMenu
        '
        Me.m_mainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_fileMenu, Me.m_toolsMenu, Me.m_helpMenu})
        '
        'm_fileMenu
        '
        Me.m_fileMenu.Index = 0
        Me.m_fileMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_fileMenuMode, Me.m_fileMenuSep1, Me.m_filePageSetup, Me.m_filePrint, Me.m_fileMenuSep2, Me.m_fileExit})
        Me.m_fileMenu.Text = "&File"
        '
        'm_fileMenuMode
        '
        Me.m_fileMenuMode.Index = 0
        Me.m_fileMenuMode.Text = "{offline mode}"
        '
        'm_fileMenuSep1
        '
        Me.m_fileMenuSep1.Index = 1
        Me.m_fileMenuSep1.Text = "-"
        '
        'm_filePageSetup
        '
        Me.m_filePageSetup.Index = 2
        Me.m_filePageSetup.Text = "Page Set&up..."
        '
        'm_filePrint
        '
        Me.m_filePrint.Index = 3
        Me.m_filePrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.m_filePrint.Text = "&Print..."
        '
        'm_fileMenuSep2
        '
        Me.m_fileMenuSep2.Index = 4
        Me.m_fileMenuSep2.Text = "-"
        '
        'm_fileExit
        '
        Me.m_fileExit.Index = 5
        Me.m_fileExit.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.m_fileExit.Text = "E&xit"
        '
        'm_toolsMenu
        '
        Me.m_toolsMenu.Index = 1
        Me.m_toolsMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_toolsFinder, Me.m_toolsRestrictionList, Me.m_toolsMenuSep1, Me.m_toolsOptions})
        Me.m_toolsMenu.Text = "&Tools"
        '
        'm_toolsFinder
        '
        Me.m_toolsFinder.Index = 0
        Me.m_toolsFinder.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.m_toolsFinder.Text = "Card &Finder"
        '
        'm_toolsRestrictionList
        '
        Me.m_toolsRestrictionList.Index = 1
        Me.m_toolsRestrictionList.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.m_toolsRestrictionList.Text = "&Restriction List"
        '
        'm_toolsMenuSep1
        '
        Me.m_toolsMenuSep1.Index = 2
        Me.m_toolsMenuSep1.Text = "-"
        '
        'm_toolsOptions
        '
        Me.m_toolsOptions.Index = 3
        Me.m_toolsOptions.Text = "&Options..."
        '
        'm_helpMenu
        '
        Me.m_helpMenu.Index = 2
        Me.m_helpMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_helpHelp, Me.m_helpContact, Me.m_helpMenuSep1, Me.m_helpAbout})
        Me.m_helpMenu.Text = "&Help"
        '
        'm_helpHelp
        '
        Me.m_helpHelp.Index = 0
        Me.m_helpHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.m_helpHelp.Text = "&RONIN Online"
        '
        'm_helpContact
        '
        Me.m_helpContact.Index = 1
        Me.m_helpContact.Text = "&Contact us"
        '
        'm_helpMenuSep1
        '
        Me.m_helpMenuSep1.Index = 2
        Me.m_helpMenuSep1.Text = "-"
        '
        'm_helpAbout
        '
        Me.m_helpAbout.Index = 3
        Me.m_helpAbout.Text = "&About..."
        '
        'm_workspacePanel
        '
        Me.m_workspacePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_workspacePanel.DockPadding.All = 8
        Me.m_workspacePanel.EndColor = System.Drawing.SystemColors.Window
        Me.m_workspacePanel.Location = New System.Drawing.Point(273, 268)
        Me.m_workspacePanel.Name = "m_workspacePanel"
        Me.m_workspacePanel.Size = New System.Drawing.Size(509, 220)
        Me.m_workspacePanel.StartColor = System.Drawing.SystemColors.Control
        Me.m_workspacePanel.Style = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.m_workspacePanel.TabIndex = 3
        '
        'm_advCaption
        '
        Me.m_advCaption.ButtonForegroundColor = System.Drawing.SystemColors.ControlDarkDark
        Me.m_advCaption.ButtonHighlightColor = System.Drawing.SystemColors.ControlLightLight
        Me.m_advCaption.EndColor = System.Drawing.SystemColors.Window
        Me.m_advCaption.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_advCaption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.m_advCaption.Location = New System.Drawing.Point(8, 6)
        Me.m_advCaption.Name = "m_advCaption"
        Me.m_advCaption.Size = New System.Drawing.Size(116, 28)
        Me.m_advCaption.StartColor = System.Drawing.SystemColors.Control
        Me.m_advCaption.TabIndex = 0
        Me.m_advCaption.Text = "Advanced"
        '
        'm_leftPanel
        '
        Me.m_leftPanel.Controls.Add(Me.m_cardListTabs)
        Me.m_leftPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.m_leftPanel.DockPadding.All = 8
        Me.m_leftPanel.EndColor = System.Drawing.SystemColors.Window
        Me.m_leftPanel.Location = New System.Drawing.Point(0, 268)
        Me.m_leftPanel.Name = "m_leftPanel"
        Me.m_leftPanel.Size = New System.Drawing.Size(268, 220)
        Me.m_leftPanel.StartColor = System.Drawing.SystemColors.Control
        Me.m_leftPanel.Style = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.m_leftPanel.TabIndex = 4
        '
        'm_cardListTabs
        '
        Me.m_cardListTabs.Controls.Add(Me.m_cardNamesTabPage)
        Me.m_cardListTabs.Controls.Add(Me.m_cardSetsTabPage)
        Me.m_cardListTabs.Controls.Add(Me.m_favoritesTabPage)
        Me.m_cardListTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_cardListTabs.HotTrack = True
        Me.m_cardListTabs.Location = New System.Drawing.Point(8, 8)
        Me.m_cardListTabs.Name = "m_cardListTabs"
        Me.m_cardListTabs.SelectedIndex = 0
        Me.m_cardListTabs.Size = New System.Drawing.Size(252, 204)
        Me.m_cardListTabs.TabIndex = 0
        '
        'm_cardNamesTabPage
        '
        Me.m_cardNamesTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.m_cardNamesTabPage.Controls.Add(Me.m_cardListView)
        Me.m_cardNamesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.m_cardNamesTabPage.Name = "m_cardNamesTabPage"
        Me.m_cardNamesTabPage.Size = New System.Drawing.Size(244, 178)
        Me.m_cardNamesTabPage.TabIndex = 0
        Me.m_cardNamesTabPage.Text = "Cards"
        '
        'm_cardListView
        '
        Me.m_cardListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_cardListView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_cardListView.Location = New System.Drawing.Point(0, 0)
        Me.m_cardListView.Name = "m_cardListView"
        Me.m_cardListView.Size = New System.Drawing.Size(244, 178)
        Me.m_cardListView.TabIndex = 0
        '
        'm_cardSetsTabPage
        '
        Me.m_cardSetsTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.m_cardSetsTabPage.Controls.Add(Me.m_setTreeView)
        Me.m_cardSetsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.m_cardSetsTabPage.Name = "m_cardSetsTabPage"
        Me.m_cardSetsTabPage.Size = New System.Drawing.Size(244, 178)
        Me.m_cardSetsTabPage.TabIndex = 1
        Me.m_cardSetsTabPage.Text = "Sets"
        '
        'm_setTreeView
        '
        Me.m_setTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_setTreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_setTreeView.Location = New System.Drawing.Point(0, 0)
        Me.m_setTreeView.Name = "m_setTreeView"
        Me.m_setTreeView.Size = New System.Drawing.Size(244, 178)
        Me.m_setTreeView.TabIndex = 0
        '
        'm_favoritesTabPage
        '
        Me.m_favoritesTabPage.Controls.Add(Me.m_favoritesBrowser)
        Me.m_favoritesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.m_favoritesTabPage.Name = "m_favoritesTabPage"
        Me.m_favoritesTabPage.Size = New System.Drawing.Size(244, 178)
        Me.m_favoritesTabPage.TabIndex = 2
        Me.m_favoritesTabPage.Text = "Favorites"
        '
        'm_favoritesBrowser
        '
        Me.m_favoritesBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_favoritesBrowser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_favoritesBrowser.Location = New System.Drawing.Point(0, 0)
        Me.m_favoritesBrowser.Name = "m_favoritesBrowser"
        Me.m_favoritesBrowser.Size = New System.Drawing.Size(244, 178)
        Me.m_favoritesBrowser.TabIndex = 0
        '
        'm_hsplit
        '
        Me.m_hsplit.BackColor = System.Drawing.Color.Transparent
        Me.m_hsplit.Location = New System.Drawing.Point(268, 268)
        Me.m_hsplit.Name = "m_hsplit"
        Me.m_hsplit.Size = New System.Drawing.Size(5, 220)
        Me.m_hsplit.TabIndex = 5
        Me.m_hsplit.TabStop = False
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Controls.Add(Me.m_advPanel)
        Me.m_headerPanel.Controls.Add(Me.m_advCaption)
        Me.m_headerPanel.Controls.Add(Me.m_offlineModeFlag)
        Me.m_headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_headerPanel.EndColor = System.Drawing.SystemColors.Control
        Me.m_headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_headerPanel.Name = "m_headerPanel"
        Me.m_headerPanel.Size = New System.Drawing.Size(782, 268)
        Me.m_headerPanel.StartColor = System.Drawing.SystemColors.Window
        Me.m_headerPanel.Style = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.m_headerPanel.TabIndex = 6
        '
        'm_advPanel
        '
        Me.m_advPanel.BackColor = System.Drawing.SystemColors.Window
        Me.m_advPanel.Caption = Me.m_advCaption
        Me.m_advPanel.Controls.Add(Me.m_advancedOptions)
        Me.m_advPanel.DockPadding.All = 4
        Me.m_advPanel.Location = New System.Drawing.Point(8, 34)
        Me.m_advPanel.Name = "m_advPanel"
        Me.m_advPanel.Size = New System.Drawing.Size(588, 222)
        Me.m_advPanel.TabIndex = 3
        Me.m_advPanel.Visible = False
        '
        'm_advancedOptions
        '
        Me.m_advancedOptions.BackColor = System.Drawing.Color.Transparent
        Me.m_advancedOptions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_advancedOptions.Location = New System.Drawing.Point(4, 4)
        Me.m_advancedOptions.Name = "m_advancedOptions"
        Me.m_advancedOptions.Size = New System.Drawing.Size(576, 212)
        Me.m_advancedOptions.TabIndex = 0
        '
        'm_offlineModeFlag
        '
        Me.m_offlineModeFlag.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_offlineModeFlag.BackColor = System.Drawing.Color.Transparent
        Me.m_offlineModeFlag.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_offlineModeFlag.Location = New System.Drawing.Point(8, 8)
        Me.m_offlineModeFlag.Name = "m_offlineModeFlag"
        Me.m_offlineModeFlag.Size = New System.Drawing.Size(768, 16)
        Me.m_offlineModeFlag.TabIndex = 4
        Me.m_offlineModeFlag.Text = "Offline Mode"
        Me.m_offlineModeFlag.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.m_offlineModeFlag.Visible = False
        '
        'm_notifyIcon
        '
        Me.m_notifyIcon.ContextMenu = Me.m_notifyContext
        Me.m_notifyIcon.Text = "RONIN"
        Me.m_notifyIcon.Visible = True
        '
        'm_notifyContext
        '
        Me.m_notifyContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_contextFinder, Me.m_contextResList, Me.m_contextSep1, Me.m_contextHideMin, Me.m_contextSep2, Me.m_contextOpen})
        '
        'm_contextFinder
        '
        Me.m_contextFinder.Index = 0
        Me.m_contextFinder.Text = "Card &Finder"
        '
        'm_contextResList
        '
        Me.m_contextResList.Index = 1
        Me.m_contextResList.Text = "&Restriction List"
        '
        'm_contextSep1
        '
        Me.m_contextSep1.Index = 2
        Me.m_contextSep1.Text = "-"
        '
        'm_contextHideMin
        '
        Me.m_contextHideMin.Index = 3
        Me.m_contextHideMin.Text = "&Hide when minimized"
        '
        'm_contextSep2
        '
        Me.m_contextSep2.Index = 4
        Me.m_contextSep2.Text = "-"
        '
        'm_contextOpen
        '
        Me.m_contextOpen.DefaultItem = True
        Me.m_contextOpen.Index = 5
        Me.m_contextOpen.Text = "&Open RONIN"
        '
        'CMainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(782, 510)
        Me.Controls.Add(Me.m_workspacePanel)
        Me.Controls.Add(Me.m_hsplit)
        Me.Controls.Add(Me.m_leftPanel)
        Me.Controls.Add(Me.m_headerPanel)
        Me.Controls.Add(Me.m_statusBar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Menu = Me.m_mainMenu
        Me.Name = "CMainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RONIN"
        Me.m_leftPanel.ResumeLayout(False)
        Me.m_cardListTabs.ResumeLayout(False)
        Me.m_cardNamesTabPage.ResumeLayout(False)
        Me.m_cardSetsTabPage.ResumeLayout(False)
        Me.m_favoritesTabPage.ResumeLayout(False)
        Me.m_headerPanel.ResumeLayout(False)
        Me.m_advPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
