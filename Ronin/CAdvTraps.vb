' Keeps a trap-card filter panel and a CDatabase's trap filters in step. Bind copies the
' database's filter values into the group box and its check boxes, and only then attaches the
' CheckedChanged handlers. From then on, each handler writes its box's state straight back into
' Filters. Select-all and clear-all flip the boxes in one pass, wrapped in a batch update while
' bound. Unbind detaches the handlers before dropping the database reference.
Imports ZalreNo.Application
Imports ZalreNo.Application.Controls
Imports ZalreNo.Application.Databases.Yugioh

Public Class CAdvTraps
    Implements IDataBound

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#End Region

#Region "IDataBound Implementation"

    ''' <summary>
    ''' Set only between Bind and Unbind; every change handler dereferences it, so it must not be
    ''' Nothing while handlers are attached.
    ''' </summary>
    Private m_dbs As CDatabase
    Private m_bound As Boolean = False

    ''' <summary>
    ''' Syncing before AddHandler means the values copied from the database do not fire handlers
    ''' that would write them back.
    ''' </summary>
    Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind

        ' set database
        m_dbs = dbs

        ' match databases state
        MatchDatabaseState()

        ' mark as bound
        m_bound = True

        ' start tracking events
        AddHandler m_groupBox.CheckedChanged, AddressOf OnGroupCheckedChanged
        AddHandler m_normal.CheckedChanged, AddressOf OnNormalChanged
        AddHandler m_continuous.CheckedChanged, AddressOf OnContinuousChanged
        AddHandler m_counter.CheckedChanged, AddressOf OnCounterChanged

    End Sub

    Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
        Get

            Return True

        End Get
    End Property

    ''' <summary>
    ''' Handlers go first, in reverse order of Bind, so none can run after m_dbs is cleared.
    ''' </summary>
    Public Sub Unbind() Implements IDataBound.Unbind

        ' stop tracking events
        RemoveHandler m_counter.CheckedChanged, AddressOf OnCounterChanged
        RemoveHandler m_continuous.CheckedChanged, AddressOf OnContinuousChanged
        RemoveHandler m_normal.CheckedChanged, AddressOf OnNormalChanged
        RemoveHandler m_groupBox.CheckedChanged, AddressOf OnGroupCheckedChanged

        ' mark as unbound
        m_bound = False

        ' remove database
        m_dbs = Nothing

    End Sub

#End Region

#Region "Reset"

    ''' <summary>
    ''' Checking the group first turns the trap filter on when bound and restores the context menu;
    ''' then every check box in the group is set on.
    ''' </summary>
    Public Sub Reset()

        ' select all
        m_groupBox.Checked = True
        OnSelectAll(Me, EventArgs.Empty)

    End Sub

#End Region

#Region "Check Group Events"

    Private Sub OnClearAll(ByVal sender As Object, ByVal args As EventArgs) Handles m_menuClearAll.Click

        ClearOrSelectAll(False)

    End Sub

    Private Sub OnContinuousChanged(ByVal sender As Object, ByVal args As EventArgs)

        m_dbs.Filters.TrapCards.Types.Continuous = m_continuous.Checked

    End Sub

    Private Sub OnCounterChanged(ByVal sender As Object, ByVal args As EventArgs)

        m_dbs.Filters.TrapCards.Types.Counter = m_counter.Checked

    End Sub

    ''' <summary>
    ''' The context menu offering select-all and clear-all is available only while the trap group
    ''' itself is enabled.
    ''' </summary>
    Private Sub OnGroupCheckedChanged(ByVal sender As Object, ByVal args As EventArgs)

        ' update database
        m_dbs.Filters.Cards.Traps = m_groupBox.Checked

        ' change context menu's state
        If (m_groupBox.Checked) Then

            Me.ContextMenu = m_contextMenu

        Else

            Me.ContextMenu = Nothing

        End If

    End Sub

    Private Sub OnNormalChanged(ByVal sender As Object, ByVal args As EventArgs)

        m_dbs.Filters.TrapCards.Types.Normal = m_normal.Checked

    End Sub

    Private Sub OnSelectAll(ByVal sender As Object, ByVal args As EventArgs) Handles m_menuSelectAll.Click

        ClearOrSelectAll(True)

    End Sub

    Private Sub ClearOrSelectAll(ByVal state As Boolean)

        ' change state of all check boxes
        Dim box As CAdvCheckBox
        Dim updated As Boolean = False

        ' While unbound no handlers are attached, so the loop only changes the boxes and no batch
        ' is opened.
        If m_bound Then m_dbs.ApplicationViews.BeginBatchUpdate()

        For Each ctrl As Control In m_groupBox.Controls

            If TypeOf ctrl Is CAdvCheckBox Then

                box = CType(ctrl, CAdvCheckBox)
                ' Only boxes that differ are flipped, so updated shows whether anything changed;
                ' with all three boxes already checked, select-all leaves it False.
                If box.Checked <> state Then

                    updated = True
                    box.Checked = state

                End If

            End If

        Next

        ' Passes whether any box actually changed to the view refresh.
        If m_bound Then m_dbs.ApplicationViews.EndBatchUpdate(updated)

    End Sub

#End Region

#Region "Match Database"

    Private Sub MatchDatabaseState()

        m_groupBox.Checked = m_dbs.Filters.Cards.Traps
        ' The handler that shows or hides the context menu is not attached yet.
        Me.ContextMenu = If(m_groupBox.Checked, m_contextMenu, Nothing)
        m_normal.Checked = m_dbs.Filters.TrapCards.Types.Normal
        m_continuous.Checked = m_dbs.Filters.TrapCards.Types.Continuous
        m_counter.Checked = m_dbs.Filters.TrapCards.Types.Counter

    End Sub

#End Region

End Class
