Imports ZalreNo.Application.Databases.Yugioh
Imports brinonex.datafile.favorites.yugioh
Imports System.ComponentModel

''' <summary>
''' Tree of favourite folders with their cards underneath, rebuilt from CGlobals.Favorites after
''' each change. At most one folder is open at a time.
''' </summary>
Public Class CFavoritesBrowser

    Implements IDataBound

    ''' <summary>
    ''' Raised with the card's ID when the user selects a card node, or clicks it again while it
    ''' is selected.
    ''' </summary>
    Public Event CardSelected(ByVal cardid As Guid)

    Private Const COLUMN_NAME As String = "name"
    Private Const COLUMN_CARDID As String = "cardid"

    Private m_bound As Boolean = False
    Private m_dbs As CDatabase
    Private m_contextNode As TreeNode
    Private m_refreshNode As TreeNode
    ''' <summary>
    ''' Both directions start Ascending, matching the items ticked in the designer.
    ''' </summary>
    Private m_folderSort As ListSortDirection = ListSortDirection.Ascending
    Private m_cardSort As ListSortDirection = ListSortDirection.Ascending

    Public Sub New()
        MyBase.New()

        '---------------------------------------------------------------------
        'Set visual defaults
        '---------------------------------------------------------------------
        InitializeComponent()

        '---------------------------------------------------------------------
        'To prevent any potential flickering on load, create the internal
        'treeview control.
        '---------------------------------------------------------------------
        m_treeView.CreateControl()
    End Sub

#Region "Control Binding"

    '*************************************************************************
    'Method:	Bind
    '
    'Purpose:	Binds this control to the specified Yugioh database model.
    '			Cannot bind if already bound.
    '
    'Coded:		07/09/2005
    '
    'Modified:	
    ' 07/17/2005: support new data file version
    '*************************************************************************
    Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind
        '---------------------------------------------------------------------
        'Verify caller isn't trying to bind twice.
        '---------------------------------------------------------------------
        If (m_bound) Then
            ' A second Bind without Unbind would attach the ListChanged handler twice, so it
            ' is refused. Call Unbind first.
            Throw New InvalidOperationException()
        End If

        '---------------------------------------------------------------------
        'Save a reference to the database for future use.
        '---------------------------------------------------------------------
        m_dbs = dbs

        '---------------------------------------------------------------------
        'Attach any database events of interest to the control so that the 
        'control can update itself in a timely manner.
        '---------------------------------------------------------------------
        AddHandler m_dbs.ApplicationViews.Card.ListChanged, AddressOf OnApplicationViewsChanged

        '---------------------------------------------------------------------
        'Note that the control is now bound.
        '---------------------------------------------------------------------
        m_bound = True

        '---------------------------------------------------------------------
        'Display the initial contents of the browser.
        '---------------------------------------------------------------------
        RefreshFavorites()
    End Sub

    '*************************************************************************
    'Property:	CanUnbind
    '
    'Purpose:	Returns whether the control is in a unbind-able state.	
    '			Always true.
    '
    'Coded:		07/09/2005
    '
    'Modified:	
    '*************************************************************************
    Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
        Get
            ' Unbinding is allowed at any time; nothing pending has to finish first.
            Return True
        End Get
    End Property

    '*************************************************************************
    'Method:	Unbind
    '
    'Purpose:	Releases references to the Yugioh database.
    '
    'Coded:		07/09/2005
    '
    'Modified:	
    '*************************************************************************
    Public Sub Unbind() Implements IDataBound.Unbind
        '---------------------------------------------------------------------
        'Don't unbind if we already are.
        '---------------------------------------------------------------------
        If (Not m_bound) Then
            ' Unbind on an unbound control does nothing, so it may be called any number of
            ' times.
            Return
        End If

        '---------------------------------------------------------------------
        'Detach all database event handlers that were attached in the 
        'bind.  This ensures the control goes away once the container
        'releases all references to it.
        '---------------------------------------------------------------------
        RemoveHandler m_dbs.ApplicationViews.Card.ListChanged, AddressOf OnApplicationViewsChanged

        '---------------------------------------------------------------------
        'Clear fields and display
        '---------------------------------------------------------------------
        m_treeView.Nodes.Clear()

        '---------------------------------------------------------------------
        'Release references.
        '---------------------------------------------------------------------
        m_dbs = Nothing
        ' From here on, RefreshFavorites and OnApplicationViewsChanged do nothing until the
        ' next Bind.
        m_bound = False

    End Sub

#End Region

#Region "Event Handlers"

    '*************************************************************************
    'Method:	OnTreeItemDrag
    '
    'Purpose:	Handles beginning a drag on a tree node
    '
    'Coded:		07/16/2005
    '
    '*************************************************************************
    Private Sub OnTreeItemDrag(ByVal sender As Object, ByVal args As ItemDragEventArgs) Handles m_treeView.ItemDrag
        '---------------------------------------------------------------------
        ' Don't care about top level folder items
        '---------------------------------------------------------------------
        If TypeOf args.Item Is CFavCardNode Then
            ' Folder nodes cannot be dragged. The card node object itself is the drag data,
            ' and OnTreeDragDrop reads it back by type name.
            DoDragDrop(args.Item, DragDropEffects.Move)
        End If
    End Sub

    '*************************************************************************
    'Method:	OnTreeDragOver
    '
    'Purpose:	Allows a user to drop selected item on a valid location
    '
    'Coded:		07/19/2005
    '
    '*************************************************************************
    Private Sub OnTreeDragOver(ByVal sender As Object, ByVal args As DragEventArgs) Handles m_treeView.DragOver

        ' Drag event coordinates are screen coordinates, unlike mouse event coordinates, hence
        ' the conversion.
        Dim pt As Point = m_treeView.PointToClient(New Point(args.X, args.Y))
        Dim objSelectedNode As TreeNode = m_treeView.GetNodeAt(pt)

        ' Only card nodes are ever dragged (see OnTreeItemDrag). The data format is the node's
        ' type name, with autoConvert on.
        If (Not args.Data.GetDataPresent(GetType(CFavCardNode).ToString, True)) Then
            args.Effect = DragDropEffects.None
        ElseIf (IsNothing(objSelectedNode)) Then
            args.Effect = DragDropEffects.None
        ElseIf (TypeOf objSelectedNode Is CFavFolderNode) Then
            ' Drops are accepted only on folder nodes. Over a card node or empty space the
            ' drop is refused rather than passed to the enclosing folder.
            args.Effect = DragDropEffects.Move
        Else
            args.Effect = DragDropEffects.None
        End If
    End Sub

    '*************************************************************************
    'Method:	OnTreeDragDrop
    '
    'Purpose:	Handles move of tree node
    '
    'Coded:		07/19/2005
    '
    '*************************************************************************
    Private Sub OnTreeDragDrop(ByVal sender As Object, ByVal args As DragEventArgs) Handles m_treeView.DragDrop

        If (Not args.Data.GetDataPresent(GetType(CFavCardNode).ToString, True)) Then
            Return
        End If

        ' DragOver sets Move only over a folder node, so any other effect means the drop is
        ' not on a valid target.
        If (args.Effect <> DragDropEffects.Move) Then
            Return
        End If

        Dim pt As Point = m_treeView.PointToClient(New Point(args.X, args.Y))
        Dim objSelectedNode As TreeNode = m_treeView.GetNodeAt(pt)

        If (IsNothing(objSelectedNode)) Then
            Return
        End If

        If (Not TypeOf objSelectedNode Is CFavFolderNode) Then
            Return

        Else
            Dim objCardNode As CFavCardNode = _
                CType(args.Data.GetData(GetType(CFavCardNode).ToString, True), CFavCardNode)

            ' Dropping on the folder the card came from does nothing. This comparison is
            ' case-sensitive, while RefreshFavorites matches folder names ignoring case.
            If (String.Compare(objSelectedNode.Text, objCardNode.ParentFolder) = 0) Then
                Return
            End If

            Try
                ' The card is added to the target before it is removed from the source. If Add
                ' throws, the card stays in its old folder. If Remove throws, the card is in
                ' both folders and the tree is not rebuilt until the next refresh.
                CGlobals.Favorites(objSelectedNode.Text).Add(objCardNode.CardID)
                CGlobals.Favorites(objCardNode.ParentFolder).Remove(objCardNode.CardID)
                RefreshFavorites()

            Catch ex As Exception
                FavoritesError(ex)
            End Try
        End If
    End Sub

    '*************************************************************************
    'Method:	OnTreeMouseUp
    '
    'Purpose:	Handles showing context menu or default select action
    '
    'Coded:		07/16/2005
    '
    '*************************************************************************
    Private Sub OnTreeMouseUp(ByVal sender As Object, ByVal args As MouseEventArgs) Handles m_treeView.MouseUp

        Select Case args.Button

            '-----------------------------------------------------------------
            ' Default selection action
            '-----------------------------------------------------------------
            Case MouseButtons.Left
                Dim objSelectedNode As TreeNode = m_treeView.SelectedNode

                If (IsNothing(objSelectedNode)) Then Return

                If (System.Windows.Forms.MouseButtons.Left = args.Button) Then
                    ' args.X and args.Y are in tree client coordinates, the same space as
                    ' Bounds. The node is acted on only when the button is released over the
                    ' node itself.
                    If (objSelectedNode.Bounds.Contains(args.X, args.Y)) Then
                        ' Calling OnSelectNode here runs the select action even for a node
                        ' that was already selected, which AfterSelect alone would not report.
                        OnSelectNode(Me, _
                            New TreeViewEventArgs(objSelectedNode))
                    End If
                End If

                '-------------------------------------------------------------
                ' Context menu action
                '-------------------------------------------------------------
            Case MouseButtons.Right
                Dim objSelectedNode As TreeNode = _
                    m_treeView.GetNodeAt(args.X, args.Y)

                '-------------------------------------------------------------
                ' If clicked on background, show the init menu
                '-------------------------------------------------------------
                If (IsNothing(objSelectedNode)) Then
                    m_context.Show(Me, _
                        Me.PointToClient(m_treeView.PointToScreen( _
                            New Point(args.X, args.Y))))

                End If

                '-------------------------------------------------------------
                ' Determine which node was clicked on, and generate 
                '-------------------------------------------------------------
                Dim objContext As ContextMenu

                If (TypeOf objSelectedNode Is CFavFolderNode) Then
                    Dim objFavNode As CFavFolderNode = _
                        CType(objSelectedNode, CFavFolderNode)

                    '---------------------------------------------------------
                    'Load folder menu
                    '---------------------------------------------------------
                    m_folderContextDelete.Text = _
                        "&Remove " & objSelectedNode.Text

                    m_folderContextRename.Text = _
                        "Re&name " & objSelectedNode.Text & "..."

                    'At least one folder must remain.
                    m_folderContextDelete.Enabled = _
                        (CGlobals.Favorites.Count > 1)

                    ' The Set as Default tick shows whether this folder is the default.
                    ' Choosing it again still calls SetDefault and rebuilds the tree.
                    m_folderContextDefault.Checked = _
                        objFavNode.Default

                    ' A fresh menu is built on each right click so the node's own items come
                    ' first, then a separator, then the background items. The template items
                    ' get their text, Enabled and Checked just before the merge.
                    objContext = New ContextMenu

                    objContext.MergeMenu(m_folderContext)
                    objContext.MenuItems.Add("-")
                    objContext.MergeMenu(m_context)

                ElseIf (TypeOf objSelectedNode Is CFavCardNode) Then

                    '---------------------------------------------------------
                    'Load card menu
                    '---------------------------------------------------------
                    m_cardContextDelete.Text = _
                        "&Remove " & objSelectedNode.Text

                    objContext = New ContextMenu
                    objContext.MergeMenu(m_cardContext)
                    objContext.MenuItems.Add("-")
                    objContext.MergeMenu(m_context)

                Else
                    ' Background clicks also end here. Their menu was already shown above, and
                    ' a Nothing node matches neither node type. m_contextNode then keeps the
                    ' node from the previous menu.
                    Return
                End If

                ' Kept for the menu Click handlers, which run after the menu closes. It
                ' persists between menus, so each handler checks the node type again before
                ' using it.
                m_contextNode = objSelectedNode

                '---------------------------------------------------------
                'Show the menu if a node was located.
                '---------------------------------------------------------
                If (Not IsNothing(objContext)) Then
                    objContext.Show(Me, Me.PointToClient(m_treeView.PointToScreen( _
                        New Point(args.X, args.Y))))
                End If

        End Select

    End Sub

    '*************************************************************************
    'Method:	OnExpandNode
    '
    'Purpose:	Handles expansion and collapse of tree nodes
    '
    'Coded:		07/16/2005
    '
    '*************************************************************************
    Private Sub OnExpandCollapseNode(ByVal sender As Object, ByVal args As TreeViewEventArgs) Handles m_treeView.AfterCollapse, m_treeView.AfterExpand

        If (TypeOf args.Node Is CFavFolderNode) Then

            Dim objNode As CFavFolderNode = _
                CType(args.Node, CFavFolderNode)

            ' Open follows the expanded state of folder nodes; card nodes are ignored.
            objNode.Open = args.Node.IsExpanded
        End If

    End Sub

    '*************************************************************************
    'Method:	OnSelectNode
    '
    'Purpose:	Handles the selection of a node
    '
    'Coded:		07/16/2005
    '
    '*************************************************************************
    Private Sub OnSelectNode(ByVal sender As Object, ByVal args As TreeViewEventArgs) Handles m_treeView.AfterSelect

        ' A click is acted on by OnTreeMouseUp, which follows; acting here too would
        ' toggle a folder twice.
        If (args.Action = TreeViewAction.ByMouse) Then Return

        '-----------------------------------------------------------------
        'Toggle collapse and expand of folder nodes
        '-----------------------------------------------------------------
        If (TypeOf args.Node Is CFavFolderNode) Then

            ' Selecting a folder toggles it. Because expanding goes through BeforeExpand,
            ' opening one folder closes the others.
            If (args.Node.IsExpanded) Then
                args.Node.Collapse()
            Else
                args.Node.Expand()
            End If

            '-----------------------------------------------------------------
            'Handle card node selections
            '-----------------------------------------------------------------
        ElseIf (TypeOf args.Node Is CFavCardNode) Then
            RaiseEvent CardSelected(CType(args.Node, CFavCardNode).CardID)
        End If

    End Sub

    '*************************************************************************
    'Method:	OnBeforeSelectNode
    '
    'Purpose:	Handles canceling selection when specified
    '
    'Coded:		07/16/2005
    '
    ' 07/29/2005 manually updates selection when only un-cancel
    '									events occur
    '*************************************************************************
    Private Sub OnBeforeSelectNode( _
        ByVal sender As Object, _
        ByVal args As TreeViewCancelEventArgs) Handles m_treeView.BeforeSelect

        '-----------------------------------------------------------------
        'All nodes must be set to not raise a BeforeSelect event except
        'when reconstructing the tree.  [When the tree is reconstructed,
        'the tree will be set to raise the BeforeSelect event.]
        '-----------------------------------------------------------------
        Dim blnRefreshSelection As Boolean = _
            args.Node Is m_refreshNode
        ' m_refreshNode is cleared on every BeforeSelect. A node stored there therefore lets
        ' exactly one following selection through unchecked, whatever its action.
        m_refreshNode = Nothing

        If (blnRefreshSelection) Then Return

        '-----------------------------------------------------------------
        'Except for when the tree is reconstructed, the BeforeSelect
        'event exists solely to suppress selections intended as mouse
        'actions.  Such selection exists solely to allow the mouseup
        'event take place uninterrupted so that its context can
        'disambiguate.
        '-----------------------------------------------------------------
        If (args.Action = TreeViewAction.Unknown) Then
            ' Selections made by code carry Action Unknown and are cancelled here. Only mouse
            ' and keyboard selections reach AfterSelect; a keyboard one toggles folders and
            ' raises CardSelected there, a click does so in OnTreeMouseUp.
            args.Cancel = True
        ElseIf (TypeOf args.Node Is CFavCardNode) Then
            '-----------------------------------------------------------------
            'Cancel selecting disabled (unmatched) cards
            '-----------------------------------------------------------------
            If (False = CType(args.Node, CFavCardNode).Enabled) Then
                ' Card nodes whose Enabled is False can never be selected by mouse or
                ' keyboard, so they never raise CardSelected that way.
                args.Cancel = True
            End If
        End If
    End Sub

    '*************************************************************************
    'Method:	OnBeforeExpandNode
    '
    'Purpose:	Handles canceling expansion when folder already expanded
    '
    'Coded:		07/16/2005
    '
    '*************************************************************************
    Private Sub OnBeforeExpandNode(ByVal sender As Object, ByVal args As TreeViewCancelEventArgs) Handles m_treeView.BeforeExpand

        '-----------------------------------------------------------------
        'Collapse all other folders before expanding sub folder
        '-----------------------------------------------------------------
        If (TypeOf args.Node Is CFavFolderNode) Then

            Dim objChildNode As TreeNode

            ' Only top-level folder nodes are collapsed, so at most one folder is open after
            ' any expansion. Each Collapse raises AfterCollapse, which updates that folder's
            ' Open flag.
            For Each objChildNode In m_treeView.Nodes
                If (TypeOf objChildNode Is CFavFolderNode) Then
                    If (objChildNode.IsExpanded) Then
                        objChildNode.Collapse()
                    End If
                End If
            Next

        End If

    End Sub

    '*************************************************************************
    'Method:	OnRemoveFolder
    '
    'Purpose:	Handles removal of folder
    '
    'Coded:		07/16/05
    '
    '*************************************************************************
    Private Sub OnRemoveFolder(ByVal sender As Object, ByVal args As EventArgs) Handles m_folderContextDelete.Click
        If (Not IsNothing(m_contextNode)) Then
            If (TypeOf m_contextNode Is CFavFolderNode) Then
                '-----------------------------------------------------------------'
                'Don't attempt to remove the last folder.
                '-----------------------------------------------------------------'
                If (CGlobals.Favorites.Count = 1) Then
                    ' Applies the same rule as the disabled Remove item, checked against the
                    ' current folder count.
                    Return
                End If

                Dim objFavNode As CFavFolderNode = CType(m_contextNode, CFavFolderNode)
                Try
                    ' Folders are looked up by node text, so a node's text must equal the
                    ' stored folder name.
                    CGlobals.Favorites.Remove(objFavNode.Text)
                    RefreshFavorites()

                Catch ex As Exception
                    FavoritesError(ex)
                End Try
            End If
        End If
    End Sub

    '*************************************************************************
    'Method:	OnRemoveCard
    '
    'Purpose:	Handles removal of card from favorites folder
    '
    'Coded:		07/16/05
    '
    '*************************************************************************
    Private Sub OnRemoveCard(ByVal sender As Object, ByVal args As EventArgs) Handles m_cardContextDelete.Click
        If (Not IsNothing(m_contextNode)) Then
            If (TypeOf m_contextNode Is CFavCardNode) Then
                Dim objFavNode As CFavCardNode = CType(m_contextNode, CFavCardNode)
                Try
                    Dim objFolder As CFavoritesFolder = CGlobals.Favorites(objFavNode.ParentFolder)

                    objFolder.Remove(objFavNode.CardID)
                    ' Only this node is removed instead of rebuilding the tree, so the open
                    ' folder and order stay as they are. If removing from the data throws, the
                    ' node is kept.
                    objFavNode.Remove()

                Catch ex As Exception
                    FavoritesError(ex)
                End Try
            End If
        End If
    End Sub

    '*************************************************************************
    'Method:	OnRenameFolder
    '
    'Purpose:	Handles renaming folder
    '
    'Coded:		07/16/05
    '
    '*************************************************************************
    Private Sub OnRenameFolder(ByVal sender As Object, ByVal args As EventArgs) Handles m_folderContextRename.Click
        If (Not IsNothing(m_contextNode)) Then
            If (TypeOf m_contextNode Is CFavFolderNode) Then
                Dim objdlgRenameFolder As CFavRenameFolder
                Dim objFavNode As CFavFolderNode = CType(m_contextNode, CFavFolderNode)
                Try
                    objdlgRenameFolder = New CFavRenameFolder(objFavNode.Text)
                    If (objdlgRenameFolder.ShowDialog(Me) <> DialogResult.OK) Then
                        Return
                    End If

                    ' The folder is looked up by its old name after the dialog returns OK;
                    ' Cancel leaves data and tree unchanged. The rebuild looks for the open
                    ' folder by its old name, so a renamed open folder comes back closed.
                    CGlobals.Favorites(objFavNode.Text).Rename(objdlgRenameFolder.FolderName)
                    RefreshFavorites()

                Catch ex As Exception
                    FavoritesError(ex)
                End Try
            End If
        End If
    End Sub

    '*************************************************************************
    'Method:	OnSetDefaultFolder
    '
    'Purpose:	Handles marking a folder as default
    '
    'Coded:		07/16/05
    '
    '*************************************************************************
    Private Sub OnSetDefaultFolder(ByVal sender As Object, ByVal args As EventArgs) Handles m_folderContextDefault.Click
        If (Not IsNothing(m_contextNode)) Then
            If (TypeOf m_contextNode Is CFavFolderNode) Then
                Dim objFavNode As CFavFolderNode = CType(m_contextNode, CFavFolderNode)
                Try
                    CGlobals.Favorites(objFavNode.Text).SetDefault()
                    RefreshFavorites()
                Catch ex As Exception
                    FavoritesError(ex)
                End Try
            End If
        End If
    End Sub

    '*************************************************************************
    'Method:	OnAddNewFolder
    '
    'Purpose:	Handles adding a new favorites folder
    '
    'Coded:		07/16/05
    '
    'Modified:	
    '*************************************************************************
    Private Sub OnAddNewFolder(ByVal sender As Object, ByVal args As EventArgs) Handles m_contextAddFolder.Click
        Dim objdlgAddFolder As New CFavNewFolder
        If (objdlgAddFolder.ShowDialog(Me) <> DialogResult.OK) Then
            Return
        End If

        ' A duplicate name is refused before Add. The name from the dialog is discarded, and
        ' the user has to start again.
        If CGlobals.Favorites.Contains(objdlgAddFolder.FolderName) Then
            MessageBox.Show( _
                 Me, _
                 "The selected folder name already exists", _
                 "Error", _
                 MessageBoxButtons.OK, MessageBoxIcon.Error)

            Exit Sub
        End If

        Try
            CGlobals.Favorites.Add(objdlgAddFolder.FolderName)
            RefreshFavorites(objdlgAddFolder.FolderName)

        Catch ex As Exception
            FavoritesError(ex)
        End Try
    End Sub

    '*************************************************************************
    'Method:	OnSortFoldersAscending
    '
    'Purpose:	Handles sorting folders ascending
    '
    'Coded:		07/29/05
    '
    'Modified:	
    '*************************************************************************
    Private Sub OnSortFoldersAscending(ByVal sender As Object, ByVal args As EventArgs) Handles m_contextSortFoldersAscending.Click
        ' Choosing the direction already in use does nothing, which avoids a rebuild.
        If (m_folderSort = ListSortDirection.Ascending) Then Return

        ' RadioCheck only changes the tick's shape, so the two items are kept exclusive by
        ' hand.
        m_contextSortFoldersAscending.Checked = True
        m_contextSortFoldersDescending.Checked = False

        m_folderSort = ListSortDirection.Ascending

        RefreshFavorites()
    End Sub

    '*************************************************************************
    'Method:	OnSortFoldersDescending
    '
    'Purpose:	Handles sorting folders descending
    '
    'Coded:		07/29/05
    '
    'Modified:	
    '*************************************************************************
    Private Sub OnSortFoldersDescending(ByVal sender As Object, ByVal args As EventArgs) Handles m_contextSortFoldersDescending.Click
        If (m_folderSort = ListSortDirection.Descending) Then Return

        m_contextSortFoldersAscending.Checked = False
        m_contextSortFoldersDescending.Checked = True
        m_folderSort = ListSortDirection.Descending

        RefreshFavorites()
    End Sub

    '*************************************************************************
    'Method:	OnSortCardsAscending
    '
    'Purpose:	Handles sorting cards ascending
    '
    'Coded:		07/29/05
    '
    'Modified:	
    '*************************************************************************
    Private Sub OnSortCardsAscending(ByVal sender As Object, ByVal args As EventArgs) Handles m_contextSortCardsAscending.Click
        If (m_cardSort = ListSortDirection.Ascending) Then Return

        ' Same exclusive ticking as the folder sort items. Card order is passed to each folder
        ' node on the next rebuild.
        m_contextSortCardsAscending.Checked = True
        m_contextSortCardsDescending.Checked = False
        m_cardSort = ListSortDirection.Ascending

        RefreshFavorites()
    End Sub

    '*************************************************************************
    'Method:	OnSortCardsDescending
    '
    'Purpose:	Handles sorting cards descending
    '
    'Coded:		07/29/05
    '
    'Modified:	
    '*************************************************************************
    Private Sub OnSortCardsDescending(ByVal sender As Object, ByVal args As EventArgs) Handles m_contextSortCardsDescending.Click
        If (m_cardSort = ListSortDirection.Descending) Then Return

        m_contextSortCardsAscending.Checked = False
        m_contextSortCardsDescending.Checked = True
        m_cardSort = ListSortDirection.Descending

        RefreshFavorites()
    End Sub

    '*************************************************************************
    'Method:	OnApplicationViewsChanged
    '
    'Purpose:	Handles updating the display when cards are appended to the
    '			result cache.
    '
    'Coded:		07/09/2005
    '
    'Modified:	
    ' 07/17/2005: support new data file version
    '*************************************************************************
    Private Sub OnApplicationViewsChanged( _
        ByVal sender As Object, _
        ByVal args As ListChangedEventArgs)

        ' The whole tree is rebuilt on every change to the card view, whatever kind of change
        ' it is.
        If (Not m_bound) Then
            Return
        End If

        RefreshFavorites()
    End Sub

#End Region

    Private Sub FavoritesError(ByVal ex As Exception)
        Dim strMessage As String = "An error has occurred accessing the RONIN Favorites data file." & vbCrLf & vbCrLf & "[{0}]: {1}"
        ' {0} is the exception's Source and {1} its Message.
        strMessage = String.Format(strMessage, ex.Source, ex.Message)
        Dim strCaption As String = "Favorites Error"

        MessageBox.Show( _
            Me, _
            strMessage, _
            strCaption, _
            MessageBoxButtons.OK, _
            MessageBoxIcon.Error)
    End Sub

    '*************************************************************************
    'Method:	RefreshFavorites
    '
    'Purpose:	Update the display result information based on the bound data
    '			store.
    '
    'Coded:		07/16/05
    '
    'Modified:	
    ' 07/17/2005: support new data file version
    ' 07/23/2005: update to work around problems in 1.1
    ' 07/29/2005: Remove original node display method
    '*************************************************************************
    Private Sub RefreshFavorites(Optional ByVal folderToOpen As String = Nothing)
        ' Before Bind and after Unbind nothing is drawn. Callers that changed the data, such
        ' as AddCardToDefaultFolder, still keep that change.
        If (Not m_bound) Then
            Return
        End If

        Dim arrFolderList As New ArrayList
        Dim strFolderOpen As String
        Dim objFolderNode As CFavFolderNode

        If (IsNothing(folderToOpen)) Then
            '-------------------------------------------------------------------
            'Determine which folder to open.
            '-------------------------------------------------------------------
            For Each node As TreeNode In m_treeView.Nodes
                ' With more than one expanded folder, the last one in tree order wins;
                ' OnBeforeExpandNode normally keeps it to one. An empty folder counts as
                ' closed (Mono keeps it expanded, as it cannot collapse it). If none is
                ' expanded, strFolderOpen stays Nothing and every folder comes back closed.
                If (node.IsExpanded AndAlso node.Nodes.Count > 0) Then
                    strFolderOpen = node.Text
                End If
            Next
        Else
            ' A given folder name overrides the currently open one, so a just-added folder, or
            ' the folder that received a card, is shown open.
            strFolderOpen = folderToOpen
        End If

        m_treeView.BeginUpdate()

        '-------------------------------------------------------------------
        'Force deselection to prevent canceled selection events from
        'disturbing 'Expand' logic.  This has the desired effect of
        'preventing selection state transfer on 'Expand' action.
        '-------------------------------------------------------------------
        m_treeView.SelectedNode = Nothing

        m_treeView.Nodes.Clear()
        Try
            For Each Folder As CFavoritesFolder In CGlobals.Favorites
                '---------------------------------------------------------------
                'Add the folders.
                '---------------------------------------------------------------
                objFolderNode = _
                    New CFavFolderNode(Folder.Name, m_dbs, m_cardSort)

                ' Folder names are matched ignoring case, so an open "Decks" reopens a folder
                ' named "decks".
                If (String.Compare(strFolderOpen, Folder.Name, True) = 0) Then
                    objFolderNode.Expand()
                End If

                arrFolderList.Add(objFolderNode)

            Next
            ' Folders are collected, sorted and added in one AddRange inside BeginUpdate, so
            ' the tree redraws once. Ascending gives "alpha", "Beta", "gamma"; Descending
            ' gives "gamma", "Beta", "alpha".
            arrFolderList.Sort(New TreeNodeComparer(m_folderSort))
            m_treeView.Nodes.AddRange( _
                CType(arrFolderList.ToArray(GetType(TreeNode)), _
                    TreeNode()))
        Finally
            ' The nodes are already cleared at this point. If reading the favorites throws,
            ' the tree is left empty and the exception goes to the caller. EndUpdate still
            ' runs so drawing resumes.
            m_treeView.EndUpdate()
        End Try

    End Sub

    Public Sub AddCardToDefaultFolder(ByVal cardid As Guid)
        Try
            ' Public entry point. A missing default folder and any failure in Add are shown to
            ' the user through FavoritesError rather than thrown to the caller.
            Dim objFolder As CFavoritesFolder = CGlobals.Favorites(CGlobals.Favorites.Default)

            If (IsNothing(objFolder)) Then
                Throw New Exception("Missing or invalid default folder.")
            End If

            objFolder.Add(cardid)
            ' Opens the default folder so the added card is visible.
            RefreshFavorites(objFolder.Name)
        Catch ex As Exception
            FavoritesError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Orders folder nodes by Text ignoring case. Descending negates the same comparison, so
    ''' names that compare equal stay equal either way.
    ''' </summary>
    Private Class TreeNodeComparer

        Implements IComparer

        Private m_sort As ListSortDirection

        Public Sub New(ByVal dir As ListSortDirection)
            m_sort = dir
        End Sub

        Public Function Compare( _
            ByVal x As Object, _
            ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim intTemp As Integer = _
                String.Compare( _
                    DirectCast(x, TreeNode).Text, _
                    DirectCast(y, TreeNode).Text, _
                    True)
            If (ListSortDirection.Ascending = m_sort) Then
                Return intTemp
            Else
                ' For example, "Alpha" against "beta" gives a negative value. Descending makes
                ' it positive, so "beta" comes first.
                Return -intTemp
            End If
        End Function
    End Class


    ''' <summary>
    ''' Tree view that passes on only the first key-down of a held key and treats a double click
    ''' as a single click.
    ''' </summary>
    Public Class FavoritesTreeView
        Inherits TreeView

        Private Const WM_LBUTTONDBLCLK As Integer = &H203
        Private Const WM_LBUTTONDOWN As Integer = &H201
        Private Const WM_KEYDOWN As Integer = &H100
        Private Const WM_KEYUP As Integer = &H101

        Private m_blockKeyDown As Boolean = False

        Public Sub New()
            MyBase.New()
        End Sub

        '*************************************************************************
        'Method:	WndProc
        '
        'Purpose:	Change a double click on the node into a single click on
        '			the node.
        '
        '*************************************************************************
        Protected Overrides Sub WndProc(ByRef msg As Message)

            ' Windows repeats WM_KEYDOWN while a key is held down. Only the first one is
            ' passed on, and the rest are dropped until a WM_KEYUP arrives, so holding an
            ' arrow key moves the selection by one node at most. Any key-up clears the block,
            ' not only the one for the held key.
            If (msg.Msg = WM_KEYDOWN) Then
                If (m_blockKeyDown) Then Return
                m_blockKeyDown = True

            ElseIf (msg.Msg = WM_KEYUP) Then
                m_blockKeyDown = False

            End If

            ' The base tree view sees a double click as a second button-down. Its own
            ' double-click handling never runs, and the second click is handled like an
            ' ordinary click.
            If (msg.Msg = WM_LBUTTONDBLCLK) Then
                msg.Msg = WM_LBUTTONDOWN
            End If

            MyBase.WndProc(msg)

        End Sub

    End Class

End Class
