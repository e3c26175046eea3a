' Main window that ties card browsing, favorites, rulings printing and the choice between online
' and offline rulings to one bound database. Bind hands the database to every child view, and
' their selection events route into OnCardSelected or OnSeriesSelected, which swap the card or set
' workspace into the right panel and record the last selection for printing. All printing goes
' through PrintDocument; rulings printouts first fill a CRulingsPrintItems queue, then get their
' rulings from a batch download (online) or from the stored offline rulings (offline). Window
' layout, open tool windows and the mode flag are read from CGlobals.Options on load and written
' back on close.
Imports System.Reflection
Imports ZalreNo.Application.Controls
Imports ZalreNo.Application.Databases.Yugioh
Imports brinonex.datafile.rulings.yugioh


Public Class CMainForm

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Declarations "

    ''' <summary>
    ''' Share of the form width given to the left panel when no saved split exists; OnResizeForm
    ''' multiplies the form width by the current share.
    ''' </summary>
    Private Const DEFAULT_LEFTPANEL_PERCENT As Single = 0.35
    ''' <summary>
    ''' Header height with the advanced panel collapsed; expanding adds the advanced panel's height
    ''' to it.
    ''' </summary>
    Private Const HEADER_PANEL_BASEHEIGHT As Integer = 38
    Private Const CONTACTUS_LINK As String = "mailto:support@mail.example"
    Private Const HELP_LINK As String = "http://www.help.example"
    ''' <summary>
    ''' The mode menu item names the mode a click switches to, so offline mode shows the online text
    ''' and vice versa.
    ''' </summary>
    Private Const MENUMODE_ENABLE As String = "Enable &Offline Mode"
    Private Const MENUMODE_DISABLE As String = "Enable &Online Mode"
    ''' <summary>
    ''' Label texts for the offline flag; the expiry variant is filled by String.Format with a day
    ''' and month name, without the year.
    ''' </summary>
    Private Const OFFLINEFLAG_EXPIRED As String = _
        "Offline Mode [Rulings Expired]"
    Private Const OFFLINEFLAG_EXPIRES_ON As String = _
        "Offline Mode [Expires {0}]"

    ''' <summary>
    ''' Left panel width as a fraction of the form width, kept so the split ratio survives resizes
    ''' and restarts.
    ''' </summary>
    Private m_leftPanelPercent As Single = DEFAULT_LEFTPANEL_PERCENT
    ''' <summary>
    ''' Stays Nothing until Bind runs; several print paths and UpdateStatusBar check it and do
    ''' nothing until then.
    ''' </summary>
    Private m_dbs As CDatabase
    ''' <summary>
    ''' Last selected card and series; a selection of one kind sets the other to Guid.Empty, and
    ''' both are handed to the print dialog as defaults.
    ''' </summary>
    Private m_selCard As Guid = Guid.Empty
    Private m_selSeries As Guid = Guid.Empty

#End Region

#Region "Event Handlers "

    ''' <summary>
    ''' Adds the card to the favorites default folder; the name argument plays no part.
    ''' </summary>
    Private Sub OnAddFavorite(ByVal cardid As Guid, ByVal name As String) _
    Handles m_cardWorkspace.AddFavorite

        Me.m_favoritesBrowser.AddCardToDefaultFolder(cardid)

    End Sub

    ''' <summary>
    ''' Keeps both menu check marks and the saved startup option in step with whether the finder is
    ''' visible, whichever way it was shown or hidden.
    ''' </summary>
    Private Sub OnCardFinderOpenClosed( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_cardFinder.VisibleChanged

        Me.m_toolsFinder.Checked = Me.m_cardFinder.Visible
        Me.m_contextFinder.Checked = Me.m_cardFinder.Visible
        CGlobals.Options.Window.ShowCardFinder = Me.m_cardFinder.Visible

    End Sub

    ''' <summary>
    ''' Any of the four views can report a card; selecting one clears the series selection so
    ''' printing defaults to the card.
    ''' </summary>
    Private Sub OnCardSelected(ByVal cardid As Guid) _
    Handles m_cardListView.CardSelected, m_setTreeView.CardSelected, _
        m_favoritesBrowser.CardSelected, m_setWorkspace.CardSelected

        Me.m_selSeries = Guid.Empty
        Me.m_selCard = cardid

        ' An empty Guid clears the workspace panel rather than showing a blank card.
        If IsNothing(cardid) OrElse cardid.CompareTo(Guid.Empty) = 0 Then

            Me.SwitchWorkspacePanels(Nothing)

        Else

            ' The workspace is put on the form first: its handle then exists, so the rulings request
            ' that SelectCard starts has its reply handled on this thread.
            Me.SwitchWorkspacePanels(Me.m_cardWorkspace)
            Me.m_cardWorkspace.SelectCard(cardid)

        End If

        ' The finder is synchronized even for an empty selection, so it follows the main window
        ' either way.
        Me.m_cardFinder.Synchronize(cardid)

    End Sub

    ''' <summary>
    ''' Collapsing returns the header to its base height before hiding the advanced panel.
    ''' </summary>
    Private Sub OnCollapseAdvanced() Handles m_advCaption.OnCollapse

        Me.m_headerPanel.Height = HEADER_PANEL_BASEHEIGHT
        Me.m_advPanel.Visible = False

    End Sub

    ''' <summary>
    ''' Toggles the mode from the saved startup flag; the switch only happens when the matching
    ''' Prepare call returns True, so a cancelled download leaves the mode unchanged.
    ''' </summary>
    Private Sub OnEnableDisableOffline( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_fileMenuMode.Click

        If CGlobals.Options.Startup.OfflineMode Then

            If Me.PrepareForOnlineMode Then Me.SwitchOnline()

        Else

            If Me.PrepareForOfflineMode Then Me.SwitchOffline()

        End If

    End Sub

    ''' <summary>
    ''' The panel is shown and refreshed first so its height is current; with a 120-pixel advanced
    ''' panel the header becomes 38 + 120 = 158.
    ''' </summary>
    Private Sub OnExpandAdvanced() Handles m_advCaption.OnExpand

        Me.m_advPanel.Visible = True
        Me.m_advPanel.Refresh()
        Me.m_headerPanel.Height = HEADER_PANEL_BASEHEIGHT + _
            Me.m_advPanel.Height

    End Sub

    ''' <summary>
    ''' Closing raises Closed, where OnFormClosed saves the window state.
    ''' </summary>
    Private Sub OnFileExit(ByVal sender As Object, ByVal args As EventArgs) _
    Handles m_fileExit.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Page Setup and Print are enabled only when at least one printer is installed; any failure
    ''' while enumerating printers counts as none.
    ''' </summary>
    Private Sub OnFileMenuOpen(ByVal sender As Object, ByVal args As EventArgs) _
    Handles m_fileMenu.Popup

        Dim hasPrinters As Boolean = False

        Try

            hasPrinters = (Printing.PrinterSettings.InstalledPrinters.Count > 0)

        Catch

            hasPrinters = False

        End Try

        Me.m_filePageSetup.Enabled = hasPrinters
        Me.m_filePrint.Enabled = hasPrinters

    End Sub

    ''' <summary>
    ''' Wired up in Bind rather than with Handles, so it fires only once a database is bound.
    ''' </summary>
    Private Sub OnFiltersChanged(ByVal sender As Object, _
    ByVal args As System.ComponentModel.ListChangedEventArgs)

        Me.UpdateStatusBar()

    End Sub

    ''' <summary>
    ''' Saves window placement, split ratio and selected tab so OnFormLoad can restore them next
    ''' start.
    ''' </summary>
    Private Sub OnFormClosed(ByVal sender As Object, ByVal args As EventArgs) _
    Handles MyBase.Closed

        ' Save the current window position
        CGlobals.Options.Window.SavePosition(Handle)
        CGlobals.Options.Window.SplitPercent = m_leftPanelPercent
        CGlobals.Options.Window.ActiveTabPage = m_cardListTabs.SelectedIndex

        ' Save our open windows so we can maintain them's position

        ' Save the Card Finder
        If Me.m_cardFinder.Handle.ToInt32 <> 0 Then

            CGlobals.Options.CardFinder.SavePosition(Me.m_cardFinder.Handle)

        End If

        ' The restriction list exists only while open, so it is checked for Nothing before its
        ' handle is read.
        If IsNothing(Me.m_resList) = False AndAlso _
        Me.m_resList.Handle.ToInt32 <> 0 Then

            CGlobals.Options.RestrictionList.SavePosition(Me.m_resList.Handle)

        End If

    End Sub

    ''' <summary>
    ''' Order matters: the split ratio is loaded before OnResizeForm so the left panel uses the
    ''' saved share, and the tab index is restored afterwards.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal args As EventArgs) _
    Handles MyBase.Load

        ' Setup our defaults
        Icon = CWindowIcons.Window
        Me.m_notifyIcon.Icon = CWindowIcons.Tray
        m_headerPanel.Height = HEADER_PANEL_BASEHEIGHT
        m_leftPanelPercent = CGlobals.Options.Window.SplitPercent

        ' Setup the known window positions
        OnResizeForm(sender, EventArgs.Empty)
        m_cardListTabs.SelectedIndex = CGlobals.Options.Window.ActiveTabPage

        ' Position the form if there is positioning info
        If CGlobals.Options.Window.HasPositioning Then

            ' Manual start position stops the framework from placing the form over the saved
            ' coordinates.
            StartPosition = FormStartPosition.Manual
            CGlobals.Options.Window.LoadPositionAndShow(Me.Handle)

        End If

        ' Set the widths of our workspaces
        Me.m_cardWorkspace.Width = Me.m_workspacePanel.Width - _
            Me.m_workspacePanel.DockPadding.Left - _
            Me.m_workspacePanel.DockPadding.Right
        ' Both workspaces get the panel's inner width, e.g. a 600-pixel panel with 8 pixels
        ' padding each side gives 584, so the first one swapped in fits before docking.
        Me.m_setWorkspace.Width = Me.m_cardWorkspace.Width

        ' Setup the tray options
        Me.m_contextHideMin.Checked = _
            CGlobals.Options.Window.HideWhenMinimized

        ' Open support windows if needed
        If CGlobals.Options.Window.ShowRestrictionList Then _
            Me.OnToolsRestrictionList(Me, EventArgs.Empty)
        ' Tool windows are reopened through the same toggle handlers as the menu, so check marks
        ' and options are set the same way.
        If CGlobals.Options.Window.ShowCardFinder Then _
            Me.OnToolsCardFinder(Me, EventArgs.Empty)

        ' Switch to the default mode
        If CGlobals.Options.Startup.OfflineMode Then

            ' Applying the saved mode also rewrites the menu text, offline flag and status
            ' indicator to match it.
            Me.SwitchOffline()

        Else

            Me.SwitchOnline()

        End If

        ' Bind to the offline rulings events
        AddHandler CGlobals.Rulings.RulingsExpired, _
            AddressOf Me.OnOfflineRulingsExpired
        ' Both rulings events only update the flag and inform the user; the form stays in offline
        ' mode.
        AddHandler CGlobals.Rulings.TimeTampered, _
            AddressOf Me.OnOfflineRulingsDateTampered

        ' Finally focus in on ourselves
        Me.Focus()

    End Sub

    Private Sub OnHelpAbout( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_helpAbout.Click

        ' The About dialog runs modally and is disposed as soon as it closes.
        Dim dlg As New CAbout

        dlg.ShowDialog(Me)
        dlg.Dispose()

    End Sub

    Private Sub OnHelpContact( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_helpContact.Click

        ' The body is a bracketed tag with spaces written as %20, holding the assembly version to
        ' three parts (major.minor.build).
        Dim asm As Assembly = GetType(CAbout).Assembly
        Dim bodyText As String = "[RONIN%20Version%20" + _
            asm.GetName.Version.ToString(3) + "]"
        ' Shell start of a mailto URI opens the default mail client; a failure is reported through
        ' StandardError instead of being thrown.
        Dim processInfo As New ProcessStartInfo(CONTACTUS_LINK + "?body=" + bodyText)

        Try

            CGlobals.ShellStart(processInfo)

        Catch ex As Exception

            CGlobals.StandardError(Me, "Launch Error", _
                "Unable to launch e-mail client", ex)

        End Try

    End Sub

    Private Sub OnHelpHelp( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_helpHelp.Click

        Dim processInfo As New ProcessStartInfo(HELP_LINK)

        Try

            CGlobals.ShellStart(processInfo)

        Catch ex As Exception

            CGlobals.StandardError(Me, "Launch Error", _
                "Unable to launch Internet browser", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Shares the Resize event with OnResizeForm; it acts only when the form has just become
    ''' minimized.
    ''' </summary>
    Private Sub OnMinimize(ByVal sender As Object, ByVal args As EventArgs) _
    Handles MyBase.Resize

        If WindowState = FormWindowState.Minimized Then

            ' Trims the process working set while the window is out of use; hiding as well takes
            ' the form off the taskbar, leaving the tray icon to restore it.
            CGlobals.CompactWorkingSet()

            ' Hide the form if needed
            If CGlobals.Options.Window.HideWhenMinimized Then _
                Me.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' A new network operation clears any error left from the previous one.
    ''' </summary>
    Private Sub OnNetOpBegin() Handles m_cardWorkspace.BeginOperation

        Me.m_statusBar.ClearError()
        Me.m_statusBar.BeginNetworkOperation()

    End Sub

    ''' <summary>
    ''' An error ends the busy state as well, so the indicator does not stay running after a
    ''' failure.
    ''' </summary>
    Private Sub OnNetOpError(ByVal ex As System.Exception) _
    Handles m_cardWorkspace.OperationError

        Me.m_statusBar.EndNetworkOperation()
        Me.m_statusBar.SetError(ex)

    End Sub

    Private Sub OnNetOpEnd() Handles m_cardWorkspace.EndOperation

        Me.m_statusBar.EndNetworkOperation()

    End Sub

    ''' <summary>
    ''' Raised by the offline rulings store; the flag is set to the expired text and repainted
    ''' before the modal message box blocks painting.
    ''' </summary>
    Private Sub OnOfflineRulingsExpired()

        Dim msg As String

        msg = "The information contained in the Offline Rulings "
        msg += "database expired, and has been deleted."
        msg += vbCrLf + vbCrLf

        msg += "You must enable the Online Mode from the File menu and "
        msg += "reconnect to the Internet in order to refresh the rulings "
        msg += "for offline use."

        ' Mark our offline mode flag
        Me.m_offlineModeFlag.Text = OFFLINEFLAG_EXPIRED
        Me.m_offlineModeFlag.Refresh()

        ' Notify the user
        MessageBox.Show( _
            Me, _
            msg, _
            "Offline Rulings Expired", _
            MessageBoxButtons.OK, _
            MessageBoxIcon.Error _
        )

    End Sub

    ''' <summary>
    ''' Same handling as expiry, with a message naming the altered clock as the reason.
    ''' </summary>
    Private Sub OnOfflineRulingsDateTampered()

        Dim msg As String

        msg = "RONIN has detected that the clock on this computer has "
        msg += "been altered in such a manner that the Offline Rulings "
        msg += "are no longer valid.  The Offline Rulings have been deleted."
        msg += vbCrLf + vbCrLf

        msg += "You must enable the Online Mode from the File menu and "
        msg += "reconnect to the Internet in order to refresh the rulings "
        msg += "for offline use."

        ' Mark our offline mode flag
        Me.m_offlineModeFlag.Text = OFFLINEFLAG_EXPIRED
        Me.m_offlineModeFlag.Refresh()

        ' Notify the user
        MessageBox.Show( _
            Me, _
            msg, _
            "System Clock Altered", _
            MessageBoxButtons.OK, _
            MessageBoxIcon.Error _
        )


    End Sub

    Private Sub OnOptions( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_toolsOptions.Click

        Dim dlg As New COptionsDialog

        dlg.ShowDialog(Me)
        dlg.Dispose()

    End Sub

    ''' <summary>
    ''' Repeats the printer check because the menu state may be stale; without printers the dialog
    ''' is not shown.
    ''' </summary>
    Private Sub OnPageSetup( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_filePageSetup.Click

        Dim hasPrinters As Boolean = False

        Try

            hasPrinters = (Printing.PrinterSettings.InstalledPrinters.Count > 0)

        Catch

            hasPrinters = False

        End Try

        If hasPrinters = False Then Exit Sub

        ' The dialog edits the settings objects held in the saved options, and they are persisted
        ' only on OK.
        Me.m_pageSetup.PageSettings = _
            CGlobals.Options.Print.PageSettings
        Me.m_pageSetup.PrinterSettings = _
            CGlobals.Options.Print.PrinterSettings

        If Me.m_pageSetup.ShowDialog(Me) = DialogResult.OK Then _
            CGlobals.Options.Print.Save()

    End Sub

    ''' <summary>
    ''' Main print entry: the dialog starts at the current card or series, and its SelectionType
    ''' picks which printing path runs.
    ''' </summary>
    Private Sub OnPrint( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_filePrint.Click

        Dim hasPrinters As Boolean = False

        ' Validate the printers
        Try

            hasPrinters = _
                (Printing.PrinterSettings.InstalledPrinters.Count > 0)

        Catch

            hasPrinters = False

        End Try

        If hasPrinters = False Then Exit Sub

        ' Setup the full print options
        Dim dlg As New CPrintDialog

        dlg.SelectedCard = Me.m_selCard
        dlg.SelectedSet = Me.m_selSeries

        If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

        ' Handle the type of printing
        Select Case dlg.SelectionType

            ' A single card goes through the same path as the workspace quick-print button.
            Case CPrintDialog.PrintSelection.SelectedCard

                Me.OnQuickPrintCard(dlg.SelectedCard)

            Case CPrintDialog.PrintSelection.SelectedFavoritesFolder

                Me.PrintFavoritesFolder(dlg.SelectedFolder, _
                    dlg.OnlyWithRulings)

            ' Printing every ruling needs a confirmation and a full rulings download before
            ' anything is queued.
            Case CPrintDialog.PrintSelection.SelectedAllRulings

                ' Setup our message
                Dim msg As String

                msg = "Printing all published card rulings will take a very "
                msg += "long time and may consume large "
                msg += "portions of paper. " + vbCrLf + vbCrLf

                msg += "It is strongly recommended that you only print "
                msg += "rulings for " + _
                    "for single cards, single sets or use the " + _
                    """Rulings booklet from "
                msg += "Favorites folder"" feature instead." + vbCrLf + vbCrLf

                msg += "Do you want to continue?"

                ' Ask if they REALLY want to do this
                If MessageBox.Show( _
                    Me, msg, _
                    "Confirm Operation", _
                    MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Warning _
                ) <> DialogResult.Yes Then Exit Sub

                ' Download all the rulings and setup the full print 
                ' functionallity
                Dim dlgDownload As New COfflineRulingsDownload(m_dbs, False)

                ' Cancelling the download ends the print without output.
                If dlgDownload.ShowDialog(Me) <> _
                Windows.Forms.DialogResult.OK Then Exit Sub

                ' Print the collection
                Me.PrintRulingsCollection(dlgDownload.DownloadedRulings)

            ' The checklist option reuses the set workspace's quick print.
            Case CPrintDialog.PrintSelection.SelectedChecklist

                ' Print the checklist
                Me.OnQuickPrintSeries(dlg.SelectedSet)

            Case CPrintDialog.PrintSelection.SelectedSet

                ' Print the set
                Me.PrintSeriesRulings(dlg.SelectedSet, dlg.OnlyWithRulings)

            Case CPrintDialog.PrintSelection.SelectedSpoiler

                ' Print the spoiler list
                Me.PrintSeriesSpoiler(dlg.SelectedSet)

        End Select

    End Sub

    ''' <summary>
    ''' Wraps the one card in a queue; PrintItemQueue then fetches its rulings online or offline and
    ''' prints with onlyRulings False.
    ''' </summary>
    Private Sub OnQuickPrintCard(ByVal cardid As Guid) _
    Handles m_cardWorkspace.QuickPrint

        If IsNothing(m_dbs) Then Exit Sub

        Dim queue As New CRulingsPrintItems

        ' Add the only item
        queue.Add( _
            CRulingsPrintItem.FromCardID(Me.m_dbs, cardid, Nothing), _
            True _
        )

        ' Download and print the items
        Me.PrintItemQueue(queue, False)


    End Sub

    ''' <summary>
    ''' Builds a checklist for the whole series; any failure is reported and the wait cursor is
    ''' always restored by Finally.
    ''' </summary>
    Private Sub OnQuickPrintSeries(ByVal seriesid As Guid) _
    Handles m_setWorkspace.QuickPrint

        If IsNothing(m_dbs) Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Grab the checklist 
            Dim doc As New CChecklistPrintDocument( _
                New CChecklistPrintItems(seriesid, Me.m_dbs) _
            )

            Me.PrintDocument(doc)

        Catch ex As Exception

            CGlobals.StandardError(Me, "Print Error", _
                "Unable to print the document", ex)

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Holds the split ratio on resize, e.g. a 1000-pixel form at 0.35 gives a 350-pixel left
    ''' panel.
    ''' </summary>
    Private Sub OnResizeForm( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles MyBase.Resize

        ' Set the width of the left panel
        Me.m_leftPanel.Width = CInt(Me.Width * m_leftPanelPercent)

    End Sub

    ''' <summary>
    ''' Recomputes the share after the splitter moves, e.g. a 400-pixel left panel on a 1000-pixel
    ''' form gives 0.4, which OnResizeForm then keeps.
    ''' </summary>
    Private Sub OnResizeLeftPanel( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_hsplit.LocationChanged

        ' Calculate the percentage of the left panel width
        m_leftPanelPercent = CSng(Me.m_leftPanel.Width / Me.Width)

    End Sub

    ''' <summary>
    ''' Cleanup runs on every close, whether from the menu toggle or the window's own close button.
    ''' </summary>
    Private Sub OnRestrictionListClosed( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_resList.Closed

        ' Uncheck the options
        Me.m_toolsRestrictionList.Checked = False
        Me.m_contextResList.Checked = False

        ' Dispose of and release the object
        Me.m_resList.Unbind()
        Me.m_resList.Dispose()
        ' Setting the field to Nothing makes the next toggle create a fresh window instead of
        ' closing this one.
        Me.m_resList = Nothing

        ' Save the current screen state
        CGlobals.Options.Window.ShowRestrictionList = False

    End Sub

    ''' <summary>
    ''' Selecting a set clears the card selection, the mirror image of OnCardSelected.
    ''' </summary>
    Private Sub OnSeriesSelected(ByVal seriesid As Guid) _
    Handles m_setTreeView.SeriesSelected

        Me.m_selCard = Guid.Empty
        Me.m_selSeries = seriesid

        If IsNothing(seriesid) OrElse seriesid.CompareTo(Guid.Empty) = 0 Then

            Me.SwitchWorkspacePanels(Nothing)

        Else

            ' The series is loaded before the set workspace is swapped in, the reverse of the card
            ' order.
            Me.m_setWorkspace.SelectSeries(seriesid)
            Me.SwitchWorkspacePanels(Me.m_setWorkspace)

        End If

    End Sub

    ''' <summary>
    ''' Tab page visibility changes whenever the tab switches, so the status bar shows counts for
    ''' the tab now shown.
    ''' </summary>
    Private Sub OnTabChanged( _
    ByVal sender As Object, _
    ByVal args As EventArgs) _
    Handles m_cardNamesTabPage.VisibleChanged, m_cardSetsTabPage.VisibleChanged

        Me.UpdateStatusBar()

    End Sub

    ''' <summary>
    ''' Toggles the finder; it is created once and only hidden and shown, never disposed here.
    ''' </summary>
    Private Sub OnToolsCardFinder( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_toolsFinder.Click, m_contextFinder.Click

        If Me.m_cardFinder.Visible Then

            Me.m_cardFinder.Hide()

        Else

            ' Load saved position
            If Me.m_cardFinder.WindowState = FormWindowState.Minimized Then _
                CGlobals.Options.CardFinder.LoadPositionAndShow(Me.m_cardFinder.Handle)

            ' Show the view and synchronize to last selected card or 
            ' series
            Me.m_cardFinder.Show()
            ' Only the last card is passed, so after a series selection the finder receives
            ' Guid.Empty.
            Me.m_cardFinder.Synchronize(Me.m_selCard)

        End If

    End Sub

    ''' <summary>
    ''' Toggles the restriction list: an open one is closed, and OnRestrictionListClosed does the
    ''' cleanup; otherwise a new one is created and bound.
    ''' </summary>
    Private Sub OnToolsRestrictionList( _
    ByVal sender As Object, _
    ByVal args As EventArgs) _
    Handles m_toolsRestrictionList.Click, m_contextResList.Click

        If IsNothing(Me.m_resList) = False Then

            ' Destroy the object
            Me.m_resList.Close()

        Else

            ' Create the object
            Me.m_resList = New CRestrictionList
            ' Bound to the current database, which is Nothing if Bind has not run.
            Me.m_resList.Bind(Me.m_dbs)
            Me.m_resList.Show()

            ' Mark the menu item as checked
            Me.m_toolsRestrictionList.Checked = True
            Me.m_contextResList.Checked = True

            ' Save the current screen state
            CGlobals.Options.Window.ShowRestrictionList = True

        End If

    End Sub

    ''' <summary>
    ''' Flips the hide-on-minimize option, keeping the menu check and saved option equal.
    ''' </summary>
    Private Sub OnTrayHideWhenMin( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_contextHideMin.Click

        Dim newValue As Boolean = Not CGlobals.Options.Window.HideWhenMinimized

        ' Update the option
        Me.m_contextHideMin.Checked = newValue
        ' When the form is already minimized the new setting applies at once: hidden if True,
        ' shown if False.
        CGlobals.Options.Window.HideWhenMinimized = newValue

        ' Change the visibility of the form as needed
        If WindowState = FormWindowState.Minimized Then Visible = (Not newValue)

    End Sub

    ''' <summary>
    ''' Visible is set before restoring, so a form hidden while minimized reappears. OnMinimize is
    ''' held off meanwhile: under Mono showing raises Resize while the form still reads minimized.
    ''' A form that is not minimized is left alone.
    ''' </summary>
    Private Sub OnTrayOpen( _
    ByVal sender As Object, _
    ByVal args As EventArgs) Handles m_notifyIcon.DoubleClick, m_contextOpen.Click

        ' Show and restore the form if needed
        If WindowState = FormWindowState.Minimized Then

            RemoveHandler MyBase.Resize, AddressOf OnMinimize
            Visible = True
            WindowState = FormWindowState.Normal
            AddHandler MyBase.Resize, AddressOf OnMinimize

        End If

    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Must run before selections, printing or status counts do anything; every child view gets the
    ''' same database.
    ''' </summary>
    Public Sub Bind(ByVal dbs As CDatabase)

        ' Bind to the dataset
        m_dbs = dbs

        ' Bind to the controls
        Me.m_setTreeView.Bind(dbs)
        Me.m_cardListView.Bind(dbs)
        Me.m_advancedOptions.Bind(dbs)
        Me.m_favoritesBrowser.Bind(dbs)
        Me.m_cardWorkspace.Bind(dbs)
        Me.m_setWorkspace.Bind(dbs)
        Me.m_cardFinder.Bind(dbs)

        ' Listen for filter changes
        AddHandler dbs.ApplicationViews.ListChanged, _
            AddressOf Me.OnFiltersChanged


    End Sub
#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' Closing on session end runs OnFormClosed, so the window state is saved before the session
    ''' ends.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As Message)

        ' Let parent handle it:
        MyBase.WndProc(msg)

        ' Close the form when the session is ending (WM_QUERYENDSESSION)
        If msg.Msg = &H11 Then _
            Me.Close()

    End Sub
#End Region


#Region " Private Properties "

    ''' <summary>
    ''' Both workspaces are created once and swapped in and out of the workspace panel; the
    ''' restriction list exists only while open.
    ''' </summary>
    Private WithEvents m_cardWorkspace As New CCardWorkspace
    Private WithEvents m_setWorkspace As New CSetWorkspace
    Private WithEvents m_resList As CRestrictionList
    Private WithEvents m_cardFinder As New CCardFinder

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Downloads rulings for every queued card in one batch and appends them to each item's
    ''' RulingsQueue; returns False, with nothing added, if the download dialog is cancelled.
    ''' </summary>
    Private Function DownloadPrintRulings( _
    ByVal queue As CRulingsPrintItems) As Boolean

        Dim batch As New CRulingsBatch
        Dim dlg As CRulingsBatchDownload
        Dim queueItem As CRulingsPrintItem
        Dim item As CRulingsPrintItem
        Dim i As Integer
        Dim rulings() As String

        ' Add all the items to the batch
        For Each item In queue

            ' The batch is keyed by card ID, and the same ID is used to read the results back.
            batch.Add(item.CardID)

        Next

        ' Download all the rulings and setup the full print functionallity
        dlg = New CRulingsBatchDownload(batch, m_dbs)

        If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            dlg.Dispose()
            Return False
        End If

        ' Handle each item 
        For Each queueItem In queue

            Try

                ' A card whose lookup throws is skipped and prints without downloaded rulings; the
                ' remaining items are still filled.
                rulings = batch(queueItem.CardID)

                For i = 0 To rulings.Length - 1

                    queueItem.RulingsQueue.Enqueue(rulings(i))

                Next

            Catch

            End Try

        Next

        ' Cleanup
        dlg.Dispose()
        Return True

    End Function

    ''' <summary>
    ''' Offline counterpart of DownloadPrintRulings: the gathering dialog fills the queue from the
    ''' stored offline rulings, and only an OK result lets printing go on.
    ''' </summary>
    Private Function DownloadOfflinePrintRulings( _
    ByVal queue As CRulingsPrintItems) As Boolean

        Dim dlg As New CGatherOfflineRulings(queue)

        Return (dlg.ShowDialog(Me) = DialogResult.OK)

    End Function

    ''' <summary>
    ''' Returns True when switching to offline mode may go ahead, False if there is no database or
    ''' the download is cancelled.
    ''' </summary>
    Private Function PrepareForOfflineMode() As Boolean

        ' We need the dataset to do this
        If IsNothing(m_dbs) Then Return False

        ' Setup our images and flags
        Dim dlg As COfflineRulingsDownload

        ' Check if we should just rush right in
        If CGlobals.Rulings.Empty = False AndAlso _
        CGlobals.Rulings.Expired = False Then

            ' Existing rulings that have not expired are offered a refresh; declining keeps them
            ' and their timestamp and returns True with no download.
            Dim msg As String
            Dim formatDate As String

            ' Setup our query message
            formatDate = CGlobals.Rulings.Expires.ToString("dd MMMM yyyy")
            msg = "The Offline Rulings database will expire on "
            msg += formatDate + "." + vbCrLf + vbCrLf

            msg += "Would you like to refresh the database contents now?"

            ' Ask them
            If MessageBox.Show( _
                Me, _
                msg, _
                "Refresh Offline Rulings", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Warning _
            ) = DialogResult.Yes Then

                ' Use the current database
                dlg = New COfflineRulingsDownload(m_dbs, True)

            Else

                ' Ignore the message
                Return True

            End If

        Else

            ' Display back the download dialog
            dlg = New COfflineRulingsDownload(m_dbs, True)

        End If

        ' Return false if not ok
        If dlg.ShowDialog(Me) <> DialogResult.OK Then Return False

        ' Record the timestamp and save it to the computer
        CGlobals.Rulings.Timestamp = DateTime.Now

        ' We're good
        Return True

    End Function

    ''' <summary>
    ''' Going online needs no preparation, so this always allows the switch.
    ''' </summary>
    Private Function PrepareForOnlineMode() As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Every print path ends here: the saved page and printer settings are applied before the modal
    ''' print controller runs the document.
    ''' </summary>
    Private Sub PrintDocument(ByVal doc As Printing.PrintDocument)

        doc.DefaultPageSettings = _
            CGlobals.Options.Print.PageSettings
        doc.PrinterSettings = _
            CGlobals.Options.Print.PrinterSettings

        Dim dlg As New CPrintController(doc)

        dlg.ShowDialog(Me)
        dlg.Dispose()

    End Sub

    ''' <summary>
    ''' A folder name missing from favorites yields an empty queue, which is still sorted and passed
    ''' on to PrintItemQueue.
    ''' </summary>
    Private Sub PrintFavoritesFolder( _
    ByVal fldr As String, _
    ByVal onlyRulings As Boolean)

        Dim queue As New CRulingsPrintItems
        Dim guid As System.Guid

        ' Ensure folder is present
        If CGlobals.Favorites.Contains(fldr) Then

            ' Add each card in the collection
            For Each guid In CGlobals.Favorites(fldr)

                ' Items start without rulings; PrintItemQueue fills them later.
                queue.Add(CRulingsPrintItem.FromCardID( _
                    Me.m_dbs, _
                    guid, _
                    Nothing), _
                    False _
                )

            Next

        End If

        ' Sort it
        queue.Sort()

        ' Display it
        Me.PrintItemQueue(queue, onlyRulings)

    End Sub

    ''' <summary>
    ''' Gets rulings for the queue by mode, then prints; the stamp is the print time when online and
    ''' the offline rulings' own timestamp when offline.
    ''' </summary>
    Private Sub PrintItemQueue( _
    ByVal queue As CRulingsPrintItems, _
    ByVal onlyRulings As Boolean)

        Try

            Me.Cursor = Cursors.WaitCursor

            Dim timeStamp As DateTime
            Dim flg As Boolean

            If CGlobals.Options.Startup.OfflineMode = False Then

                ' Set the timestamp as now
                timeStamp = DateTime.Now

                ' Download them items
                flg = Me.DownloadPrintRulings(queue)

            Else

                ' Set the timestamp as the offline rulings
                timeStamp = CGlobals.Rulings.Timestamp

                ' Download the items for offline mode
                flg = Me.DownloadOfflinePrintRulings(queue)

            End If

            ' A cancelled download ends here; Finally still restores the cursor because Exit Sub
            ' leaves through it.
            If flg = False Then Exit Sub

            ' Print it
            Me.PrintDocument( _
                New CRulingsPrintDocument(queue, timeStamp, onlyRulings) _
            )

        Catch ex As Exception

            CGlobals.StandardError(Me, "Print Error", _
                "Unable to print rulings document", ex)

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Turns a downloaded rulings collection into a print queue; each entry must hold a Guid key
    ''' and an ArrayList of rulings, or the cast throws and the error is reported.
    ''' </summary>
    Private Sub PrintRulingsCollection(ByVal col As CRulingsCollection)

        Dim id As Guid
        Dim rules As ArrayList
        Dim item As System.Collections.DictionaryEntry
        Dim queue As New CRulingsPrintItems

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Add each item to the collection
            For Each item In col

                id = DirectCast(item.Key, Guid)
                rules = DirectCast(item.Value, ArrayList)
                queue.Add(CRulingsPrintItem.FromCardID( _
                    Me.m_dbs, _
                    id, _
                    rules _
                ), True)

            Next

            ' Sort and print it
            queue.Sort()
            ' Stamped with the current time since the rulings were just downloaded; onlyRulings is
            ' False so every card prints.
            Me.PrintDocument(New CRulingsPrintDocument( _
                queue, Date.Now, False _
            ))

        Catch ex As Exception

            CGlobals.StandardError(Me, "Print Error", _
                "Unable to print rulings collection document", ex)

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Queues every card of the series from the Print table, sorted, and sends the queue through
    ''' PrintItemQueue.
    ''' </summary>
    Private Sub PrintSeriesRulings( _
    ByVal seriesid As Guid, _
    ByVal onlyRulings As Boolean)

        Dim queue As New CRulingsPrintItems
        Dim colCards As DataColumn

        ' Gather the relevant information
        colCards = Me.m_dbs.Tables.Print.Columns("CARDID")

        ' Get all the items in the current series
        Dim row As DataRow
        ' The filter quotes the series ID in hyphenated "D" format to match it as a string in the
        ' seriesid column.
        For Each row In Me.m_dbs.Tables.Print.Select( _
        "seriesid = '" + seriesid.ToString("D") + "'")

            queue.Add(CRulingsPrintItem.FromCardID( _
                Me.m_dbs, _
                DirectCast(row(colCards), Guid), _
                Nothing _
            ), False)

        Next

        ' Sort the queue and print the items
        queue.Sort()
        Me.PrintItemQueue(queue, onlyRulings)

    End Sub

    ''' <summary>
    ''' Same flow as the checklist print, producing a spoiler document for the series instead.
    ''' </summary>
    Private Sub PrintSeriesSpoiler(ByVal seriesid As Guid)

        If IsNothing(Me.m_dbs) Then Exit Sub

        Try

            Me.Cursor = Cursors.WaitCursor

            Dim doc As New CSpoilerPrintDocument( _
                New CSpoilerPrintItems(seriesid, Me.m_dbs) _
            )

            Me.PrintDocument(doc)

        Catch ex As Exception

            CGlobals.StandardError(Me, "Print Error", _
                "Unable to print the document", ex)

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' The flag reads expired when the offline store is empty or expired; otherwise it shows the
    ''' expiry day and month.
    ''' </summary>
    Private Sub SwitchOffline()

        Dim flagText As String

        ' Setup the offline flag
        If CGlobals.Rulings.Empty OrElse _
        CGlobals.Rulings.Expired Then

            flagText = OFFLINEFLAG_EXPIRED

        Else

            flagText = String.Format(OFFLINEFLAG_EXPIRES_ON, _
                CGlobals.Rulings.Expires.ToString("dd MMMM"))

        End If

        ' Setup the form display
        Me.m_fileMenuMode.Text = MENUMODE_DISABLE
        Me.m_offlineModeFlag.Text = flagText
        Me.m_offlineModeFlag.Visible = True
        Me.m_statusBar.IndicatorVisible = False

        ' Save mode
        CGlobals.Options.Startup.OfflineMode = True

    End Sub

    ''' <summary>
    ''' Hides the offline flag and shows the network indicator again, then records online as the
    ''' startup mode.
    ''' </summary>
    Private Sub SwitchOnline()

        ' Setup the form display
        Me.m_fileMenuMode.Text = MENUMODE_ENABLE
        Me.m_offlineModeFlag.Visible = False
        Me.m_statusBar.IndicatorVisible = True

        ' Save mode
        CGlobals.Options.Startup.OfflineMode = False

    End Sub

    ''' <summary>
    ''' Only the first control in the panel is treated as the current workspace; passing Nothing
    ''' removes it and leaves the panel empty.
    ''' </summary>
    Private Sub SwitchWorkspacePanels(ByVal newControl As Control)

        ' Switch the right panel
        Dim oldControl As Control
        ' oldControl stays Nothing when the panel is empty, so the removal step is skipped.
        If Me.m_workspacePanel.Controls.Count > 0 Then _
            oldControl = Me.m_workspacePanel.Controls.Item(0)

        ' Remove the old control
        If oldControl Is newControl Then Exit Sub
        ' The new control is added and docked before the old one leaves, so the panel always holds
        ' at least one control during the swap.
        If IsNothing(newControl) = False Then
            newControl.SendToBack()
            Me.m_workspacePanel.Controls.Add(newControl)
            newControl.Dock = DockStyle.Fill

            newControl.BringToFront()
        End If
        If IsNothing(oldControl) = False Then
            Me.m_workspacePanel.Controls.Remove(oldControl)
            ' The form's own control-removed handling is raised for the workspace leaving the
            ' nested panel.
            MyBase.OnControlRemoved(New ControlEventArgs(oldControl))
        End If

    End Sub

    ''' <summary>
    ''' Shows counts for whichever tab is visible; a view count below the table count means filters
    ''' hide rows, e.g. " Filters active. 120 of 500 cards displayed".
    ''' </summary>
    Private Sub UpdateStatusBar()

        If IsNothing(m_dbs) Then Exit Sub

        If Me.m_cardNamesTabPage.Visible Then

            If m_dbs.ApplicationViews.Card.Count <> _
            m_dbs.Tables.Card.Rows.Count Then

                Me.m_statusBar.Text = _
                    " Filters active. " + _
                    CStr(m_dbs.ApplicationViews.Card.Count) + _
                    " of " + _
                    CStr(m_dbs.Tables.Card.Rows.Count) + _
                    " cards displayed"

            Else

                Me.m_statusBar.Text = " " + _
                    CStr(m_dbs.ApplicationViews.Card.Count) + _
                    " cards"

            End If

        ElseIf Me.m_cardSetsTabPage.Visible Then

            If m_dbs.ApplicationViews.Print.Count <> _
            m_dbs.Tables.Print.Rows.Count Then

                Me.m_statusBar.Text = _
                    " Filters active. " + _
                    CStr(m_dbs.ApplicationViews.Print.Count) + _
                    " of " + _
                    CStr(m_dbs.Tables.Print.Rows.Count) + _
                    " cards displayed"

            Else

                Me.m_statusBar.Text = " " + _
                    CStr(m_dbs.ApplicationViews.Print.Count) + _
                    " cards"

            End If

        Else

            ' Neither tab visible means there is nothing to count, so the text is cleared.
            Me.m_statusBar.Text = String.Empty

        End If

    End Sub
#End Region

End Class
