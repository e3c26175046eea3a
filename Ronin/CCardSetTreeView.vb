' Shows the rows of a bound print view as a two-level tree, with card nodes grouped under series
' nodes, and raises CardSelected or SeriesSelected with the Guid kept in the picked node's Tag.
' Bind caches the print table's columns and the print-to-series relation, then forces a full
' rebuild. Every ListChanged from the view, and every sort-menu change, rebuilds the whole tree
' the same way. Card nodes are sorted, grouped into a new series node each time the code changes,
' and the series nodes are then sorted by text. After a rebuild, expanded series and the old
' selection are restored by FullPath, and m_refreshNode and m_holdSel keep that restore from being
' cancelled or re-raised as a user selection.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Collections.Specialized

Imports ZalreNo.Database
Imports ZalreNo.Application

Public Class CCardSetTreeView
    Implements IDataBound

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_treeView.CreateControl()
    End Sub

#Region " Events "
    ''' <summary>
    ''' Raised from OnSelectionChanged with the card id taken from a CardTreeNode's Tag.
    ''' </summary>
    Public Event CardSelected(ByVal cardid As Guid)
    ''' <summary>
    ''' Raised when a SeriesTreeNode is picked; its Tag must unbox to a Guid.
    ''' </summary>
    Public Event SeriesSelected(ByVal seriesid As Guid)
#End Region

#Region " TreeView Classes "
    ''' <summary>
    ''' Drops each WM_KEYDOWN that arrives after an earlier one until a WM_KEYUP is seen, so holding
    ''' a key down acts once instead of auto-repeating through the nodes.
    ''' </summary>
    Public Class SetTreeView
        Inherits TreeView

        Private Const WM_KEYDOWN As Integer = &H100 '256
        Private Const WM_KEYUP As Integer = &H101 '257

        ''' <summary>
        ''' True between a passed key-down and the next key-up; while true, further key-down
        ''' messages never reach the base TreeView.
        ''' </summary>
        Private m_blockKeyDown As Boolean = False

        Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
            If msg.Msg = WM_KEYDOWN Then
                If m_blockKeyDown Then Return
                m_blockKeyDown = True
            ElseIf msg.Msg = WM_KEYUP Then
                m_blockKeyDown = False
            End If
            MyBase.WndProc(msg)
        End Sub
    End Class

    ''' <summary>
    ''' Series node whose Tag is the series id; OnSelectionChanged tests for this type to tell
    ''' series from cards.
    ''' </summary>
    Private Class SeriesTreeNode
        Inherits TreeNode

        Public Sub New(ByVal name As String, ByVal seriesid As Object)
            MyBase.New(name)

            MyBase.Tag = seriesid
        End Sub
    End Class

    ''' <summary>
    ''' Card node labelled "fullNumber - name", tagged with the card id, and keeping the code used
    ''' for grouping and the row used to find its series.
    ''' </summary>
    Private Class CardTreeNode
        Inherits TreeNode

        Public Sub New(ByVal printRow As DataRow, ByVal dcCardID As DataColumn, ByVal dcCode As DataColumn, ByVal dcNumber As DataColumn, ByVal dcName As DataColumn)
            MyBase.New()

            m_printRow = printRow

            ' CStr throws on a DBNull value, so number, name and code must hold values in every
            ' row the view exposes.
            MyBase.Text = CStr(printRow(dcNumber)) + " - " + CStr(printRow(dcName))
            MyBase.Tag = printRow(dcCardID)

            m_code = CStr(printRow(dcCode))
        End Sub

        Public ReadOnly Property Code() As String
            Get
                Return m_code
            End Get
        End Property

        Public ReadOnly Property Row() As DataRow
            Get
                Return m_printRow
            End Get
        End Property

        Private m_printRow As DataRow
        Private m_code As String
    End Class

    ''' <summary>
    ''' Orders card nodes by code first, then by label ignoring case. Because code is the primary
    ''' key, cards with equal codes end up next to each other, which the grouping loop in
    ''' OnPrintViewChanged depends on.
    ''' </summary>
    Private Class CardTreeNodeComparer
        Implements IComparer

        Public Sub New(ByVal dir As ListSortDirection)
            MyBase.New()

            m_sort = dir
        End Sub

        Public Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                    Implements IComparer.Compare

            Dim result As Integer

            Dim xnode As CardTreeNode = CType(x, CardTreeNode)
            Dim ynode As CardTreeNode = CType(y, CardTreeNode)

            ' The code comparison is case-sensitive, so "a" and "A" count as different codes and
            ' produce different series nodes.
            result = String.Compare(xnode.Code, ynode.Code)
            If result = 0 Then
                result = String.Compare(xnode.Text, ynode.Text, True)
            End If

            ' Descending negates the whole result. For example, codes A, A, B become B, A, A, and
            ' the two A cards also swap their label order.
            If m_sort = ListSortDirection.Descending Then
                Return -result
            End If

            Return result
        End Function

        Private m_sort As ListSortDirection
    End Class

    ''' <summary>
    ''' Orders series nodes by label, ignoring case, in the chosen direction.
    ''' </summary>
    Private Class TreeNodeComparer
        Implements IComparer

        Public Sub New(ByVal dir As ListSortDirection)
            MyBase.New()

            m_sort = dir
        End Sub

        Public Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                    Implements IComparer.Compare

            Dim result As Integer = String.Compare(CType(x, TreeNode).Text, CType(y, TreeNode).Text, True)
            If m_sort = ListSortDirection.Descending Then
                Return -result
            End If

            Return result
        End Function

        Private m_sort As ListSortDirection
    End Class
#End Region

#Region " IDataBind Implementation "
    ''' <summary>
    ''' Order matters here: columns and the relation must be cached and m_bound set before the
    ''' forced Reset, because OnPrintViewChanged does nothing while unbound. Assigning the
    ''' WithEvents field also attaches the ListChanged handler.
    ''' </summary>
    Public Sub Bind(ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase) Implements IDataBound.Bind
        m_dvPrints = dbs.ApplicationViews.Print
        m_dtPrints = dbs.Tables.Print

        m_dcCardID = m_dtPrints.Columns(COLUMN_CARDID)
        m_dcCode = m_dtPrints.Columns(COLUMN_CODE)
        m_dcFullNumber = m_dtPrints.Columns(COLUMN_FULLNUMBER)
        m_dcName = m_dtPrints.Columns(COLUMN_NAME)

        m_dcSeriesDesc = dbs.Tables.Series.Columns(COLUMN_DESC)
        m_dcSeriesId = dbs.Tables.Series.Columns(COLUMN_SERIESID)
        m_drSeries = m_dtPrints.ParentRelations(RELATION_PRINT_TO_SERIES)

        m_bound = True

        Me.OnPrintViewChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub

    Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Setting m_dvPrints to Nothing detaches the ListChanged handler. With m_bound False, a later
    ''' sort change leaves the tree alone.
    ''' </summary>
    Public Sub Unbind() Implements IDataBound.Unbind
        m_treeView.Nodes.Clear()

        m_drSeries = Nothing

        m_dcSeriesId = Nothing
        m_dcSeriesDesc = Nothing

        m_dcName = Nothing
        m_dcFullNumber = Nothing
        m_dcCode = Nothing
        m_dcCardID = Nothing

        m_dtPrints = Nothing
        m_dvPrints = Nothing

        m_bound = False
    End Sub
#End Region

#Region " Data Event Handlers "
    ''' <summary>
    ''' The change type in args is ignored; every notification rebuilds the tree from scratch.
    ''' </summary>
    Private Sub OnPrintViewChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs) Handles m_dvPrints.ListChanged
        Dim lCard As ArrayList
        Dim lTree As ArrayList
        Dim lexp As StringCollection
        Dim lpath As String
        Dim nodeSeries As TreeNode
        Dim nodeRefresh As TreeNode
        Dim lastCode As String

        lastCode = String.Empty
        If m_bound Then
            ' If nothing is selected, lpath stays Nothing, and no node matches it during the
            ' restore pass.
            If Not IsNothing(m_treeView.SelectedNode) Then
                lpath = m_treeView.SelectedNode.FullPath
            End If

            lexp = New StringCollection
            ' Only top-level nodes are checked, since only series nodes have children to expand.
            For Each n As TreeNode In m_treeView.Nodes
                If n.IsExpanded Then
                    lexp.Add(n.FullPath)
                End If
            Next

            m_treeView.BeginUpdate()
            m_treeView.SelectedNode = Nothing
            m_treeView.Nodes.Clear()

            lTree = New ArrayList
            ' Capacity is preset to the row count, because each row yields exactly one card node.
            lCard = New ArrayList(m_dvPrints.Count)

            Try
                For n As Integer = 0 To m_dvPrints.Count - 1
                    Dim printRow As DataRow = CType(m_dvPrints(n), DataRow)
                    lCard.Add(New CardTreeNode(printRow, _
                                m_dcCardID, m_dcCode, m_dcFullNumber, m_dcName))
                Next

                lCard.Sort(New CardTreeNodeComparer(m_sortCards))

                For n As Integer = 0 To lCard.Count - 1
                    Dim cardNode As CardTreeNode = CType(lCard.Item(n), CardTreeNode)
                    ' A series node is created for the first card and whenever the code differs
                    ' from the previous card's code. Sorted codes A, A, B give two series nodes, A
                    ' holding two cards and B holding one. The label comes from the first card of
                    ' each run.
                    If IsNothing(nodeSeries) OrElse String.Compare(lastCode, cardNode.Code) <> 0 Then
                        nodeSeries = CreateSeriesNode(cardNode)
                        lTree.Add(nodeSeries)

                        lastCode = cardNode.Code
                    End If
                    nodeSeries.Nodes.Add(cardNode)
                Next

                ' Sorting series nodes moves whole groups, so the card order inside each group
                ' stays as the card sort left it.
                lTree.Sort(New TreeNodeComparer(m_sortSets))
                m_treeView.Nodes.AddRange(CType(lTree.ToArray(GetType(TreeNode)), TreeNode()))

                ' Restores expansion by matching the saved FullPath strings. The selection is
                ' found on a series node or one of its children, and the first match wins when
                ' labels repeat.
                For Each n As TreeNode In m_treeView.Nodes
                    If IsNothing(n.Parent) AndAlso lexp.Contains(n.FullPath) Then
                        n.Expand()
                    End If
                    If IsNothing(nodeRefresh) Then
                        If String.Compare(n.FullPath, lpath) = 0 Then
                            nodeRefresh = n
                        Else
                            For Each d As TreeNode In n.Nodes
                                If String.Compare(d.FullPath, lpath) = 0 Then
                                    nodeRefresh = d
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next

                ' m_refreshNode lets OnBeforeSelectNode pass this programmatic selection.
                ' m_holdSel makes the following AfterSelect return without raising an event, so a
                ' rebuild does not re-announce the old selection.
                If Not IsNothing(nodeRefresh) Then
                    m_refreshNode = nodeRefresh

                    m_holdSel = True
                    m_treeView.SelectedNode = nodeRefresh

                    ' The parent is made visible first so that the card's own EnsureVisible can
                    ' scroll to it.
                    If Not IsNothing(nodeRefresh.Parent) Then nodeRefresh.Parent.EnsureVisible()
                    nodeRefresh.EnsureVisible()
                End If
            Finally
                ' Runs in Finally so the tree resumes drawing even when building a node throws.
                m_treeView.EndUpdate()
            End Try
        End If
    End Sub
#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' Also called directly from OnMouseDownInTree, when the user clicks the node that is already
    ''' selected.
    ''' </summary>
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal args As TreeViewEventArgs) Handles m_treeView.AfterSelect
        If IsNothing(m_treeView.SelectedNode) Then Return

        ' Swallows exactly one AfterSelect, the one caused by the restore in OnPrintViewChanged.
        If m_holdSel Then
            m_holdSel = False

            Return
        End If

        If TypeOf m_treeView.SelectedNode Is SeriesTreeNode Then
            RaiseEvent SeriesSelected(CType(m_treeView.SelectedNode.Tag, Guid))
        Else
            RaiseEvent CardSelected(CType(m_treeView.SelectedNode.Tag, Guid))
        End If
    End Sub

    ''' <summary>
    ''' Cancels selections whose action is Unknown (set from code rather than by mouse or keyboard),
    ''' except the node the rebuild is restoring. m_refreshNode is cleared on every call, so that
    ''' exemption is used only once.
    ''' </summary>
    Private Sub OnBeforeSelectNode(ByVal sender As Object, ByVal args As TreeViewCancelEventArgs) Handles m_treeView.BeforeSelect
        Dim refreshSelected As Boolean = (args.Node Is m_refreshNode)

        m_refreshNode = Nothing

        If refreshSelected Then Return

        args.Cancel = (args.Action = TreeViewAction.Unknown)
    End Sub

    ''' <summary>
    ''' Clicking inside the bounds of the already-selected node raises the selection event again,
    ''' because clicking it does not raise AfterSelect again.
    ''' </summary>
    Private Sub OnMouseDownInTree(ByVal sender As Object, ByVal args As MouseEventArgs) Handles m_treeView.MouseDown
        If IsNothing(m_treeView.SelectedNode) Then Return

        If m_treeView.SelectedNode.Bounds.Contains(args.X, args.Y) Then OnSelectionChanged(Me, New TreeViewEventArgs(m_treeView.SelectedNode, TreeViewAction.ByMouse))
    End Sub

    ''' <summary>
    ''' Keeps the current selection in view after expanding every series.
    ''' </summary>
    Private Sub OnExpandAll(ByVal sender As Object, ByVal args As EventArgs) Handles m_expandAll.Click
        Dim selNode As TreeNode = m_treeView.SelectedNode

        m_treeView.BeginUpdate()
        Try
            m_treeView.ExpandAll()

            If Not IsNothing(selNode) Then
                selNode.EnsureVisible()
                m_treeView.SelectedNode = selNode
            End If
        Finally
            m_treeView.EndUpdate()
        End Try
    End Sub

    Private Sub OnCollapseAll(ByVal sender As Object, ByVal args As EventArgs) Handles m_collapseAll.Click
        Dim selNode As TreeNode = m_treeView.SelectedNode

        m_treeView.BeginUpdate()
        Try
            m_treeView.CollapseAll()

            ' Only a top-level selection is re-selected, because a selected card is hidden once
            ' its series collapses.
            If Not IsNothing(selNode) AndAlso IsNothing(selNode.Parent) Then
                selNode.EnsureVisible()
                m_treeView.SelectedNode = selNode
            End If
        Finally
            m_treeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Returns early when the direction is already set, avoiding a needless rebuild. Otherwise it
    ''' syncs the menu checks, then rebuilds with the new card order.
    ''' </summary>
    Private Sub OnSortCardsAscending(ByVal sender As Object, ByVal args As EventArgs) Handles m_sortCardsAscending.Click
        If m_sortCards = ListSortDirection.Ascending Then
            Return
        End If

        m_sortCardsAscending.Checked = True
        m_sortCardsDescending.Checked = False

        m_sortCards = ListSortDirection.Ascending
        OnPrintViewChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub

    ''' <summary>
    ''' Mirror of OnSortCardsAscending for the descending card order.
    ''' </summary>
    Private Sub OnSortCardsDescending(ByVal sender As Object, ByVal args As EventArgs) Handles m_sortCardsDescending.Click
        If m_sortCards = ListSortDirection.Descending Then
            Return
        End If

        m_sortCardsAscending.Checked = False
        m_sortCardsDescending.Checked = True

        m_sortCards = ListSortDirection.Descending
        OnPrintViewChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub

    ''' <summary>
    ''' Changes only the order of series nodes; the cards inside each series keep their order.
    ''' </summary>
    Private Sub OnSortSetsAscending(ByVal sender As Object, ByVal args As EventArgs) Handles m_sortSetsAscending.Click
        If m_sortSets = ListSortDirection.Ascending Then
            Return
        End If

        m_sortSetsAscending.Checked = True
        m_sortSetsDescending.Checked = False

        m_sortSets = ListSortDirection.Ascending
        OnPrintViewChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub

    ''' <summary>
    ''' Mirror of OnSortSetsAscending for the descending series order.
    ''' </summary>
    Private Sub OnSortSetsDescending(ByVal sender As Object, ByVal args As EventArgs) Handles m_sortSetsDescending.Click
        If m_sortSets = ListSortDirection.Descending Then
            Return
        End If

        m_sortSetsAscending.Checked = False
        m_sortSetsDescending.Checked = True

        m_sortSets = ListSortDirection.Descending
        OnPrintViewChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub
#End Region

#Region " Helper Methods "
    ''' <summary>
    ''' Follows print_to_series from the card's row to its series row, supplying the node's label
    ''' and the id stored in its Tag.
    ''' </summary>
    Private Function CreateSeriesNode(ByVal node As CardTreeNode) As TreeNode
        Dim row As DataRow = node.Row.GetParentRow(m_drSeries)

        Return New SeriesTreeNode(CStr(row(m_dcSeriesDesc)), row(m_dcSeriesId))
    End Function
#End Region

#Region " Data Bindings "
    ''' <summary>
    ''' WithEvents, so assigning this field in Bind or Unbind attaches or detaches
    ''' OnPrintViewChanged.
    ''' </summary>
    Private WithEvents m_dvPrints As System.ComponentModel.IBindingList

    Private m_bound As Boolean
    Private m_dtPrints As DataTable
    ''' <summary>
    ''' Node the current rebuild is restoring; OnBeforeSelectNode reads it and clears it.
    ''' </summary>
    Private m_refreshNode As TreeNode
    ''' <summary>
    ''' Set just before a restore selection so the AfterSelect it triggers raises no event.
    ''' </summary>
    Private m_holdSel As Boolean = False
    Private m_dcCardID, m_dcCode, m_dcFullNumber, m_dcName, m_dcSeriesDesc, _
        m_dcSeriesId As DataColumn
    Private m_drSeries As System.Data.DataRelation

    Private Const RELATION_PRINT_TO_SERIES As String = "print_to_series"
    Private Const COLUMN_CARDID As String = "cardid"
    Private Const COLUMN_CODE As String = "code"
    Private Const COLUMN_DESC As String = "description"
    Private Const COLUMN_FULLNUMBER As String = "fullNumber"
    Private Const COLUMN_NAME As String = "name"
    Private Const COLUMN_SERIESID As String = "seriesid"
#End Region


    ''' <summary>
    ''' Directions read by the comparers on the next rebuild; the sort menu handlers change them.
    ''' </summary>
    Private m_sortCards As ListSortDirection = ListSortDirection.Ascending
    Private m_sortSets As ListSortDirection = ListSortDirection.Ascending
End Class
