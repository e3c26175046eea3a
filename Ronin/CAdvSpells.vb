Imports ZalreNo.Application.Controls
Imports ZalreNo.Application.Databases.Yugioh

Partial Public Class CAdvSpells
    Implements IDataBound

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind
        ' Set the associated database and match the state.
        m_dbs = dbs
        ' This runs before the handlers are attached, so copying the database state into the boxes
        ' does not write the same values back into the filters. It needs m_dbs set first.
        MatchDatabaseState()
        m_bound = True

        ' Connect to the events.
        AddHandler m_groupBox.CheckedChanged, AddressOf OnGroupCheckedChanged
        AddHandler m_normal.CheckedChanged, AddressOf OnNormalChanged
        AddHandler m_continuous.CheckedChanged, AddressOf OnContinuousChanged
        AddHandler m_equip.CheckedChanged, AddressOf OnEquipChanged
        AddHandler m_field.CheckedChanged, AddressOf OnFieldChanged
        AddHandler m_quickPlay.CheckedChanged, AddressOf OnQuickPlayChanged
        AddHandler m_ritual.CheckedChanged, AddressOf OnRitualChanged
    End Sub

    Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
        Get
            Return True
        End Get
    End Property

    Public Sub Unbind() Implements IDataBound.Unbind
        ' Disconnect from the events.
        RemoveHandler m_ritual.CheckedChanged, AddressOf OnRitualChanged
        RemoveHandler m_quickPlay.CheckedChanged, AddressOf OnQuickPlayChanged
        RemoveHandler m_field.CheckedChanged, AddressOf OnFieldChanged
        RemoveHandler m_equip.CheckedChanged, AddressOf OnEquipChanged
        RemoveHandler m_continuous.CheckedChanged, AddressOf OnContinuousChanged
        RemoveHandler m_normal.CheckedChanged, AddressOf OnNormalChanged
        RemoveHandler m_groupBox.CheckedChanged, AddressOf OnGroupCheckedChanged

        ' Disassociate the database.
        m_bound = False
        m_dbs = Nothing
    End Sub

    Public Sub Reset()
        ' Reset the group, and select all fields.
        m_groupBox.Checked = True
        ' While unbound no handlers are attached, so this only sets the boxes. While bound, each
        ' box that changes also updates its filter.
        OnSelectAll(Me, EventArgs.Empty)
    End Sub

    Private Sub OnClearAll(ByVal sender As Object, ByVal args As EventArgs) Handles m_menuClearAll.Click
        ' Clear all fields.
        ClearOrSelectAll(False)
    End Sub

    Private Sub OnContinuousChanged(ByVal sender As Object, ByVal args As EventArgs)
        ' Update the filters.
        m_dbs.Filters.SpellCards.Types.Continuous = m_continuous.Checked
    End Sub

    Private Sub OnEquipChanged(ByVal sender As Object, ByVal args As EventArgs)
        ' Update the filters.
        m_dbs.Filters.SpellCards.Types.Equipment = m_equip.Checked
    End Sub

    Private Sub OnFieldChanged(ByVal sender As Object, ByVal args As EventArgs)
        ' Update the filters.
        m_dbs.Filters.SpellCards.Types.Field = m_field.Checked
    End Sub

    Private Sub OnGroupCheckedChanged(ByVal sender As Object, ByVal args As EventArgs)
        ' Update the filters.
        m_dbs.Filters.Cards.Spells = m_groupBox.Checked

        ' Show or hide context menu.
        If m_groupBox.Checked Then
            Me.ContextMenu = m_contextMenu
        Else
            Me.ContextMenu = Nothing
        End If
    End Sub

    Private Sub OnNormalChanged(ByVal sender As Object, ByVal args As EventArgs)
        ' Update the filters.
        m_dbs.Filters.SpellCards.Types.Normal = m_normal.Checked
    End Sub

    Private Sub OnQuickPlayChanged(ByVal sender As Object, ByVal args As System.EventArgs)
        ' Update the filters.
        m_dbs.Filters.SpellCards.Types.QuickPlay = m_quickPlay.Checked
    End Sub

    Private Sub OnRitualChanged(ByVal sender As Object, ByVal args As EventArgs)
        ' Update the filters.
        m_dbs.Filters.SpellCards.Types.Ritual = m_ritual.Checked
    End Sub

    Private Sub OnSelectAll(ByVal sender As Object, ByVal args As System.EventArgs) Handles m_menuSelectAll.Click
        ' Select all fields.
        ClearOrSelectAll(True)
    End Sub

    Private Sub ClearOrSelectAll(ByVal state As Boolean)
        ' Cycle through each checkbox and set it to the given state.
        Dim box As CAdvCheckBox
        Dim changed As Boolean = False
        ' While bound, each box handler writes a filter as the box changes, so the batch lets the
        ' views refresh once. EndBatchUpdate is told whether any box actually changed. While
        ' unbound there is no database to batch.
        If m_bound Then m_dbs.ApplicationViews.BeginBatchUpdate()
        ' Only the CAdvCheckBox children of the group box are touched.
        For Each ctl As Control In m_groupBox.Controls
            If TypeOf ctl Is CAdvCheckBox Then
                box = CType(ctl, CAdvCheckBox)
                ' Boxes already in the wanted state are skipped, so they raise no change event and
                ' do not count as a change.
                If box.Checked <> state Then
                    changed = True
                    box.Checked = state
                End If
            End If
        Next
        If m_bound Then m_dbs.ApplicationViews.EndBatchUpdate(changed)
    End Sub

    ''' <summary>
    ''' This requires m_dbs to be set, and Bind is its only caller.
    ''' </summary>
    Private Sub MatchDatabaseState()
        ' Make sure we're in the same state as the database.
        m_groupBox.Checked = m_dbs.Filters.Cards.Spells
        ' The handler that shows or hides the context menu is not attached yet.
        Me.ContextMenu = If(m_groupBox.Checked, m_contextMenu, Nothing)
        m_normal.Checked = m_dbs.Filters.SpellCards.Types.Normal
        m_continuous.Checked = m_dbs.Filters.SpellCards.Types.Continuous
        m_equip.Checked = m_dbs.Filters.SpellCards.Types.Equipment
        m_field.Checked = m_dbs.Filters.SpellCards.Types.Field
        m_quickPlay.Checked = m_dbs.Filters.SpellCards.Types.QuickPlay
        m_ritual.Checked = m_dbs.Filters.SpellCards.Types.Ritual
    End Sub

    Private m_dbs As CDatabase
    Private m_bound As Boolean = False
End Class
