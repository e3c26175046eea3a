' Shows the cards of a Yugioh database as a sorted single-column list with an auto-completing
' write-in box above it. Bind hooks the list to the database's card view, and every ListChanged
' event from that view merges the sorted rows into the existing ListView items. Typing, clicking
' or activating an item keeps the box and the list selection in step and raises CardSelected with
' the card's Guid. The shared m_sort direction drives the comparers, the merge and the re-sort, so
' the ListView items must stay ordered by m_sort between calls.
#Region " Imports "

Imports System.Text
Imports System.ComponentModel

Imports ZalreNo.Application.Controls
Imports ZalreNo.Application.Databases.Yugioh

#End Region

Partial Public Class CCardListView
    Implements IDataBound

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Private Constants "

    ''' <summary>
    ''' Column names looked up in the card table during Bind; DEFAULT_COLUMN_WIDTH is the narrowest
    ''' the list column is ever sized to.
    ''' </summary>
    Private Const COLUMN_CARDID As String = "cardid"
    Private Const COLUMN_NAME As String = "name"
    Private Const DEFAULT_COLUMN_WIDTH As Integer = 50

#End Region

#Region " Private Class "

    ''' <summary>
    ''' Orders ListViewItems by their Text, ignoring case; any direction other than Ascending
    ''' negates the result, giving the reverse order.
    ''' </summary>
    Private Class ListViewItemComparer
        Implements System.Collections.IComparer

#Region " Fields "

        Private m_dir As ListSortDirection

#End Region

#Region " Constructor "

        Public Sub New(Optional ByVal dir As ListSortDirection = ListSortDirection.Ascending)
            m_dir = dir
        End Sub

#End Region

#Region " Compare "

        Public Function Compare(ByVal left As Object, ByVal right As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim lvLeft As ListViewItem = CType(left, ListViewItem)
            Dim lvRight As ListViewItem = CType(right, ListViewItem)
            Dim ret As Integer

            ret = String.Compare(lvLeft.Text, lvRight.Text, True)

            Select Case m_dir
                Case ListSortDirection.Ascending
                    Return ret
                Case Else
                    Return -ret
            End Select
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Orders DataRows by the string form of one column, ignoring case, and negates the result for
    ''' any direction other than Ascending.
    ''' </summary>
    Private Class CardRowNameComparer
        Implements System.Collections.IComparer

#Region " Fields "

        Private m_col As DataColumn
        Private m_dir As ListSortDirection
#End Region

#Region " Constructor "

        Public Sub New(ByVal column As DataColumn, Optional ByVal dir As ListSortDirection = ListSortDirection.Ascending)
            m_col = column
            m_dir = dir
        End Sub

#End Region

#Region " Compare "
        Public Function Compare(ByVal left As Object, ByVal right As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim rowLeft As DataRow = CType(left, DataRow)
            Dim rowRight As DataRow = CType(right, DataRow)
            Dim ret As Integer

            ' The parameters are reused to hold the column values, which are then converted with
            ' CStr before comparing.
            left = rowLeft(m_col)
            right = rowRight(m_col)
            ret = String.Compare(CStr(left), CStr(right), True)

            Select Case m_dir
                Case ListSortDirection.Ascending
                    Return ret
                Case Else
                    Return -ret
            End Select
        End Function
#End Region

    End Class

#End Region

#Region " Fields "

    ''' <summary>
    ''' Both columns are resolved in Bind and stay Nothing until then.
    ''' </summary>
    Private m_dcName As DataColumn
    Private m_dcCardID As DataColumn

    ''' <summary>
    ''' Declared WithEvents so that assigning it in Bind also hooks its ListChanged event to
    ''' OnCardViewChanged; a non-Nothing value also marks the control as bound.
    ''' </summary>
    Private WithEvents m_dvCards As IBindingList
    Private m_sort As ListSortDirection = ListSortDirection.Ascending

#End Region

#Region " Events "

    Public Event CardSelected(ByVal cardid As Guid)

#End Region

#Region " Implementation "

    ''' <summary>
    ''' Sets up the necessary bindings to enable
    ''' auto-complete.  One-time bind, cannot be unbound.
    ''' </summary>
    ''' <param name="dbs">DBS object from which to bind from.</param>
    Public Sub Bind(ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase) Implements IDataBound.Bind
        ' Binding is one-time: a second call throws rather than rebinding to another database.
        If Not IsNothing(m_dvCards) Then
            Throw New InvalidOperationException()
        End If

        Dim dt As DataTable = dbs.Tables.Card
        Dim completer As AutoComplete
        Dim converter As ObjectToString

        'Fetch the allcards table
        'and detect appropriate columns
        m_dvCards = dbs.ApplicationViews.Card
        m_dcName = dt.Columns(COLUMN_NAME)
        m_dcCardID = dt.Columns(COLUMN_CARDID)

        converter = AddressOf CardRowToString
        ' The completer reads m_dvCards and turns each row into text through CardRowToString.
        completer = New AutoComplete(m_writeIn, m_dvCards, converter)
        completer.AutoSuggest = True
        completer.AutoAppend = True
        completer.UseTab = True

        'Force a refresh to prime it
        OnCardViewChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub

    Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
        Get
            Return False
        End Get
    End Property

    Public Sub Unbind() Implements IDataBound.Unbind
        Throw New InvalidOperationException("CCardListView cannot be unbound")
    End Sub

    Private Sub OnCardViewChanged(ByVal sender As Object, _
            ByVal args As System.ComponentModel.ListChangedEventArgs) _
            Handles m_dvCards.ListChanged
        Dim item As ListViewItem

        ' BeginUpdate and EndUpdate in the Finally block hold off repainting during the merge and
        ' release it even if the merge throws.
        m_writeIn.Reset()
        m_listView.BeginUpdate()
        Try
            MergeUpdateList()
            ResizeListColumn()

            ' After a merge the previously selected item may have moved, so it is scrolled back
            ' into view and its text is copied into the box.
            If m_listView.SelectedItems.Count > 0 Then
                item = m_listView.SelectedItems(0)

                m_listView.EnsureVisible(item.Index)
                m_writeIn.Text = item.Text()
                m_writeIn.SelectAll()
            End If
        Finally
            m_listView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Copies every item's text, one per line, in the list's current sort order.
    ''' </summary>
    Private Sub OnCopyList(ByVal sender As Object, ByVal args As EventArgs) _
            Handles m_contextCopy.Click
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()

        For Each item As ListViewItem In m_listView.Items
            sb.Append(item.Text() + vbNewLine)
        Next

        Clipboard.SetDataObject(sb.ToString(), True)
    End Sub

    Private Sub OnMouseDownInList(ByVal sender As Object, ByVal args As MouseEventArgs) _
            Handles m_listView.MouseDown
        ' SelectedIndexChanged does not fire when an already selected item is clicked again, so a
        ' click inside that item's bounds re-runs OnSelectionChanged and raises CardSelected
        ' again.
        If m_listView.SelectedItems.Count = 0 Then Exit Sub
        If m_listView.SelectedItems(0).Bounds.Contains(args.X, args.Y) Then
            OnSelectionChanged(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal args As EventArgs) _
            Handles m_listView.ItemActivate, m_listView.SelectedIndexChanged
        If m_listView.SelectedItems.Count = 0 Then Exit Sub

        m_writeIn.Text = m_listView.SelectedItems(0).Text
        m_writeIn.SelectAll()
        ' The Tag is set from the card ID column in CreateListItemFromRow and is cast to Guid
        ' here.
        RaiseEvent CardSelected(CType(m_listView.SelectedItems(0).Tag, Guid))
    End Sub

    Private Sub OnSortAscending(ByVal sender As Object, ByVal args As EventArgs) _
            Handles m_sortAscending.Click
        ' Returns early when the direction is unchanged, which avoids a needless re-sort;
        ' otherwise it syncs both menu checks before sorting.
        If m_sort = ListSortDirection.Ascending Then Exit Sub

        m_sortAscending.Checked = True
        m_sortDescending.Checked = False
        m_sort = ListSortDirection.Ascending
        SortList()
    End Sub

    Private Sub OnSortDescending(ByVal sender As Object, ByVal args As EventArgs) _
            Handles m_sortDescending.Click
        ' Mirrors OnSortAscending for the descending direction.
        If m_sort = ListSortDirection.Descending Then Exit Sub

        m_sortAscending.Checked = False
        m_sortDescending.Checked = True
        m_sort = ListSortDirection.Descending
        SortList()
    End Sub

    Private Sub OnWriteInChanged(ByVal sender As Object, ByVal args As EventArgs) _
            Handles m_writeIn.SelectionChanged
        Dim current, scan As ListViewItem

        'Try not to search the whole list if we already have it
        'in our sights.
        If m_listView.SelectedItems.Count > 0 AndAlso _
                String.Compare(m_listView.SelectedItems(0).Text, m_writeIn.Text(), True) = 0 _
                Then current = m_listView.SelectedItems(0)

        'Try to scroll the listview to cover whatever card is selectedtext
        'in the box right now.
        If IsNothing(current) Then
            ' Looks for a case-insensitive exact match on the whole text; a partial entry matches
            ' nothing and leaves the list unchanged.
            For Each scan In m_listView.Items
                If String.Compare(scan.Text(), m_writeIn.Text, True) = 0 _
                        Then current = scan : Exit For
            Next
        End If
        If IsNothing(current) Then Exit Sub

        current.EnsureVisible()

        ' Passes the matched item's index to ApiHelpers.AsyncSelectListViewItem.
        ApiHelpers.AsyncSelectListViewItem(m_listView, current.Index)
    End Sub

    ''' <summary>
    ''' Extraction function to create text from rows
    ''' </summary>
    Private Function CardRowToString(ByVal obj As Object) As String
        ' Any failure, such as a non-DataRow object or a value CStr cannot convert, returns an
        ' empty string instead of throwing into the completer.
        Try
            Return CStr(CType(obj, DataRow)(m_dcName))
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Create a single ListViewItem from a DataRowView
    ''' </summary>
    Private Function CreateListItemFromRow(ByVal row As DataRow) As ListViewItem
        Dim ret As ListViewItem

        ret = New ListViewItem(CStr(row(m_dcName)))
        ret.Tag = row(m_dcCardID)

        Return ret
    End Function

    ''' <summary>
    ''' Update the list box with current items
    ''' </summary>
    Private Sub MergeUpdateList()
        ' Merges in place instead of clearing and refilling, so items whose names still match keep
        ' their object, selection and Tag as they are.
        Dim list As New ArrayList(m_dvCards)
        Dim front, back As Integer
        Dim compare, i As Integer

        list.Sort(New CardRowNameComparer(m_dcName, m_sort))

        back = 0 : front = 0
        ' Works like a sorted merge: both sequences must be in m_sort order. For example, with
        ' items [Apple, Cherry] and rows [Banana, Cherry, Date], Apple sorts before Banana and is
        ' removed. Banana is then inserted before Cherry, and Cherry matches Cherry. The loop
        ' ends, and Date is appended after it.
        Do While back < m_listView.Items.Count AndAlso front < list.Count
            With CType(list(front), DataRow)
                compare = String.Compare(m_listView.Items(back).Text(), _
                    CStr(.Item(m_dcName)), True)
                ' Negating the result lets the same less-than and greater-than tests work when
                ' both sequences run in descending order.
                If m_sort = ListSortDirection.Descending Then compare = -compare

                ' An item that sorts before the current row cannot match any later row, so it is
                ' removed and back stays put to test the next item.
                If compare < 0 Then
                    m_listView.Items.RemoveAt(back)
                ElseIf compare > 0 Then
                    m_listView.Items.Insert(back, CreateListItemFromRow(CType(list(front), DataRow)))
                    back += 1   'No need to update this one further
                    front += 1  'We added the missing one
                Else
                    back += 1   'Keep as is...
                    front += 1  'and also advance
                End If
            End With
        Loop

        'We ended the compare, so the remainder are new
        Do While back < m_listView.Items.Count
            m_listView.Items.RemoveAt(back)
        Loop

        ' Rows left after the items run out sort after every remaining item, so they are appended
        ' at the end.
        For i = front To list.Count - 1
            m_listView.Items.Add(CreateListItemFromRow(CType(list(i), DataRow)))
        Next 'i
    End Sub

    Private Sub ResizeListColumn()
        ' The width is the widest measured item text, rounded up, but never under the default,
        ' plus 5 pixels of padding. For example, a widest text of 120.3 becomes 121 and then 126.
        Dim maxWidth As Integer = DEFAULT_COLUMN_WIDTH
        Dim gfx As Graphics = m_listView.CreateGraphics()
        Dim listFont As Font = m_listView.Font()
        Dim item As ListViewItem
        Dim iWidth As Integer

        Try
            For i As Integer = 0 To m_listView.Items.Count() - 1
                item = m_listView.Items(i)
                iWidth = CInt(Math.Ceiling(gfx.MeasureString(item.Text(), listFont).Width))
                If iWidth > maxWidth Then maxWidth = iWidth
            Next 'i

            m_listViewColumn.Width = maxWidth + 5
        Finally
            ' The Graphics from CreateGraphics is disposed even if measuring throws.
            gfx.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Re-orders the existing items to match m_sort, which keeps MergeUpdateList's ordering
    ''' assumption true after the direction changes.
    ''' </summary>
    Private Sub SortList()
        m_listView.BeginUpdate()
        Try
            Dim list As New ArrayList(m_listView.Items)

            list.Sort(New ListViewItemComparer(m_sort))

            m_listView.Items.Clear()
            ' Clearing and re-adding the sorted copies rebuilds the item order; the selected item
            ' is then scrolled back into view.
            m_listView.Items.AddRange(CType(list.ToArray(GetType(ListViewItem)), ListViewItem()))

            If m_listView.SelectedItems.Count > 0 Then
                m_listView.EnsureVisible(m_listView.SelectedItems(0).Index)
            End If
        Finally
            m_listView.EndUpdate()
        End Try
    End Sub

#End Region

End Class
