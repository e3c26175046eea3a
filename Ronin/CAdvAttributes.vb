Imports ZalreNo.Application.Databases.Yugioh
Imports ZalreNo.Application.Controls


''' <summary>
''' Lists each distinct monster attribute as a checkbox and mirrors the checked set into the
''' database's attribute filter.
''' </summary>
Public Class CAdvAttributes
    Implements IDataBound

    Private Const COLUMN_ATTRIBUTE As String = "attribute"

    '=== Interface ===
    Private m_dbs As CDatabase
    Private m_bound As Boolean = False

    '=== Logic ===
    Private WithEvents m_dvMonsterCard As DataView 'This is the primary view of cards
    ''' <summary>
    ''' Stays False until the list first becomes visible, so checks made before that never reach the
    ''' filter.
    ''' </summary>
    Private m_ready As Boolean = False 'Means that changes in the listview will update the dbs object

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Interface "
    'Connects to the datasource
    Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind
        m_dbs = dbs
        m_dvMonsterCard = New DataView(dbs.Tables.MonsterCard)
        ' Sorting puts equal attributes next to each other, which the de-duplication in
        ' OnTableViewChanged relies on.
        m_dvMonsterCard.Sort = COLUMN_ATTRIBUTE
        ' Fill the list before matching the filter; with the list still empty, every new item
        ' comes in checked.
        OnTableViewChanged(Me, New System.ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.Reset, 0))
        MatchDatabaseState()
        m_bound = True
        ' Attached last so the programmatic checks above raise no ItemCheck.
        AddHandler m_listView.ItemCheck, AddressOf OnItemCheck
    End Sub


    'Indicates whether setting Unbind will break anything
    ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
        Get
            Return True
        End Get
    End Property

    'Will 'disconnect' from the datasource
    Public Sub Unbind() Implements IDataBound.Unbind
        RemoveHandler m_listView.ItemCheck, AddressOf OnItemCheck
        m_bound = False
        m_listView.Items.Clear()
        m_dvMonsterCard = Nothing
        m_dbs = Nothing
    End Sub

    'Unchecks all items in the view
    Public Sub ClearAll()
        ' Suspend ItemCheck handling so the loop doesn't push a partial range per item; the filter
        ' is cleared once below.
        Dim wasReady As Boolean = m_ready
        m_ready = False
        For Each item As ListViewItem In m_listView.Items
            item.Checked = False
        Next
        If m_bound Then m_dbs.Filters.MonsterCards.Attributes.ClearAll()
        m_ready = wasReady
    End Sub

    Public Sub SelectAll()
        ' Same suppression as ClearAll, followed by a single SelectAll on the filter.
        Dim wasReady As Boolean = m_ready
        m_ready = False
        For Each item As ListViewItem In m_listView.Items
            item.Checked = True
        Next
        If m_bound Then m_dbs.Filters.MonsterCards.Attributes.SelectAll()
        m_ready = wasReady
    End Sub

    'Handles user interaction with the list of attributes
    Private Sub OnItemCheck(ByVal sender As Object, ByVal args As ItemCheckEventArgs)
        If Not m_ready Then Return
        ' ItemCheck fires before Checked changes, so CheckedItems still holds the old set;
        ' unchecking the only checked item empties it.
        If args.NewValue = CheckState.Unchecked AndAlso m_listView.CheckedItems.Count = 1 Then
            'Essentially clears all filters
            m_dbs.Filters.MonsterCards.Attributes.ClearAll()
            Return
        ElseIf args.NewValue = CheckState.Checked AndAlso m_listView.CheckedItems.Count + 1 = m_listView.Items.Count Then
            ' Reached when checking the last unchecked item, e.g. 5 of 6 already checked.
            m_dbs.Filters.MonsterCards.Attributes.SelectAll()
            Return
        Else
            'Gotta do the range update
            Dim checkedCount As Integer = m_listView.CheckedItems.Count
            If args.NewValue = CheckState.Checked Then
                checkedCount += 1
            Else
                checkedCount -= 1
            End If

            ' Sized to the count after the change: 4 checked, checking one more gives 5 slots.
            Dim newRange(checkedCount - 1) As String
            Dim i As Integer = 0
            For Each item As ListViewItem In m_listView.Items
                'Skip over the item in question and add it only if it's new state is checked
                If item.Index <> args.Index Then
                    If item.Checked = True Then
                        newRange(i) = item.Text
                        i += 1
                    End If
                ElseIf args.NewValue = CheckState.Checked Then
                    newRange(i) = item.Text
                    i += 1
                End If
            Next

            m_dbs.Filters.MonsterCards.Attributes.SetRange(newRange)
        End If
    End Sub

#End Region

    'Configures disabled and enabled looks for attributes list
    Private Sub OnListEnabledChanged(ByVal sender As Object, ByVal args As EventArgs) Handles m_listView.EnabledChanged
        'Grab background and foreground colors
        Dim background As Color = SystemColors.Window
        Dim foreground As Color = SystemColors.ControlText
        If Not m_listView.Enabled Then
            background = SystemColors.Control
            foreground = SystemColors.GrayText
        End If

        'for each item apply the new colors
        For i As Integer = 0 To m_listView.Items.Count - 1
            Dim item As ListViewItem = m_listView.Items(i)
            ' Items hold their own colors, so each one is recolored when the list's enabled state
            ' changes.
            item.BackColor = background
            item.ForeColor = foreground
        Next
    End Sub

    'Activates handling of user input in the listview
    Private Sub OnListVisibleChanged(ByVal sender As Object, ByVal args As EventArgs) Handles m_listView.VisibleChanged
        If m_listView.Visible Then
            ' Never reset to False when the list is hidden again.
            m_ready = True
        End If
    End Sub

    'Handles changes in the set of attributes
    Private Sub OnTableViewChanged(ByVal sender As Object, ByVal args As ComponentModel.ListChangedEventArgs) Handles m_dvMonsterCard.ListChanged
        'Track current checked values, clear the view, then update it
        Dim checkedAttributes As New ArrayList
        Dim attrColumn As DataColumn = m_dvMonsterCard.Table.Columns(COLUMN_ATTRIBUTE)
        For Each item As ListViewItem In m_listView.CheckedItems
            checkedAttributes.Add(item.Text)
        Next

        ' An all-checked list, including an empty one, keeps newly added attributes checked.
        Dim wasAllChecked As Boolean = (checkedAttributes.Count = m_listView.Items.Count)
        m_listView.BeginUpdate()
        m_listView.Items.Clear()
        Try
            Dim previousAttribute As String = String.Empty

            'Index through the dataview adding unique values to the listview
            'This method invokes the associated datatable's standard sort
            For Each viewRow As DataRowView In m_dvMonsterCard
                Dim row As DataRow = viewRow.Row
                ' The comparison ignores case, so values differing only in case collapse into the
                ' first one seen.
                If String.Compare(CStr(row(attrColumn)), previousAttribute, True) <> 0 Then
                    previousAttribute = CStr(row(attrColumn))
                    Dim item As New ListViewItem(previousAttribute)
                    If wasAllChecked OrElse checkedAttributes.Contains(previousAttribute) Then
                        item.Checked = True
                    End If
                    m_listView.Items.Add(item)
                End If
            Next

            'Update width of attribute listview to fit the newly added items
            Dim pic As Graphics = m_listView.CreateGraphics
            Dim maxWidth As Integer = 10
            For Each item As ListViewItem In m_listView.Items
                Dim newSize As SizeF = pic.MeasureString(item.Text, m_listView.Font)
                Dim thisWidth As Integer = CInt(newSize.Width)
                If thisWidth > maxWidth Then
                    maxWidth = thisWidth
                End If
            Next
            ' Widest text, at least 10, plus 25; a widest item of 48 gives 73.
            m_attrHeader.Width = maxWidth + 25
            pic.Dispose()
        Finally
            m_listView.EndUpdate()
        End Try
    End Sub

    'Sets the list's selections to match the dbs' selections
    Private Sub MatchDatabaseState()
        'clear the selections
        Dim allSelected As Boolean = False
        ' A count of zero means no explicit range; AllSelected then decides whether all items or
        ' none are checked.
        If m_dbs.Filters.MonsterCards.Attributes.Count = 0 Then
            If m_dbs.Filters.MonsterCards.Attributes.AllSelected Then
                allSelected = True
            End If
            For Each item As ListViewItem In m_listView.Items
                item.Checked = allSelected
            Next
        Else
            For Each item As ListViewItem In m_listView.Items
                item.Checked = m_dbs.Filters.MonsterCards.Attributes.Contains(item.Text)
            Next
        End If
    End Sub

End Class
