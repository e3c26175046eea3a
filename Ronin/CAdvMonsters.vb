' A Windows Forms control that shows the monster-card filters of a bound CDatabase as a checkable
' group box and a set of check boxes, and writes the user's changes back to those filters. Bind
' hands the database to the IDataBound child controls inside the group box, copies the current
' filter values into the boxes through MatchDatabaseState, and then attaches CheckedChanged
' handlers so that each later toggle sets one filter flag. Unbind undoes these steps in reverse
' order. The select-all and clear-all menu handlers change several boxes at once and, while bound,
' wrap those changes in a batch update on ApplicationViews.
Imports ZalreNo.Application.Databases.Yugioh
Imports ZalreNo.Application.Controls

Public Class CAdvMonsters
    Implements IDataBound

    'Member variables.
    '-----------------------------------------------------------------------
    Private m_dbs As CDatabase
    ''' <summary>
    ''' True only between Bind and Unbind. The menu handlers test it before starting or ending a
    ''' batch update, so Reset can call them on an unbound control without touching m_dbs.
    ''' </summary>
    Private m_bound As Boolean = False
    
    'Constructor.
    '-----------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
        InitializeComponent() 'Required by the Windows Form Designer
    End Sub

    'Binds database to the control.
    '-----------------------------------------------------------------------
    Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind
        ' Only direct children of m_groupBox that implement IDataBound receive the database.
        ' Controls nested deeper, or placed outside the group box, are not bound here.
        Dim obj As Control
        For Each obj In m_groupBox.Controls
            If TypeOf obj Is IDataBound Then
                CType(obj, IDataBound).Bind(dbs)
            End If
        Next

        ' MatchDatabaseState runs before any handler is attached. Setting each Checked value from
        ' the filters therefore cannot call a handler and write the same value back into the
        ' filters.
        m_dbs = dbs
        MatchDatabaseState()
        m_bound = True

        ' Each handler copies one box's Checked value into one filter flag. Calling Bind twice
        ' without an Unbind in between attaches every handler a second time.
        AddHandler m_groupBox.CheckedChanged, AddressOf OnGroupCheckedChanged
        AddHandler m_normal.CheckedChanged, AddressOf OnNormalChanged
        AddHandler m_fusion.CheckedChanged, AddressOf OnFusionChanged
        AddHandler m_ritual.CheckedChanged, AddressOf OnRitualChanged
        AddHandler m_normalEffect.CheckedChanged, AddressOf OnNormalEffectChanged
        AddHandler m_fusionEffect.CheckedChanged, AddressOf OnFusionEffectChanged
        AddHandler m_ritualEffect.CheckedChanged, AddressOf OnRitualEffectChanged
        AddHandler m_spiritEffect.CheckedChanged, AddressOf OnSpiritEffectChanged
        AddHandler m_toonEffect.CheckedChanged, AddressOf OnToonEffectChanged
        AddHandler m_unionEffect.CheckedChanged, AddressOf OnUnionEffectChanged
    End Sub

    'Whether or not the contents can be unbound.
    '-----------------------------------------------------------------------
    Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
        Get
            ' Every child is asked and the loop does not stop early. A single child returning
            ' False makes the result False, and with no IDataBound children the result is True.
            Dim result As Boolean = True
            Dim obj As Control

            For Each obj In m_groupBox.Controls
                If TypeOf obj Is IDataBound Then
                    If Not CType(obj, IDataBound).CanUnbind Then
                        result = False
                    End If
                End If
            Next

            Return result
        End Get
    End Property

    'Unbinds all database information.
    '-----------------------------------------------------------------------
    Public Sub Unbind() Implements IDataBound.Unbind
        ' The handlers are detached before m_dbs is cleared, so a Checked change after Unbind
        ' cannot reach a handler that would read Nothing. They are removed in the reverse of the
        ' order Bind added them.
        RemoveHandler m_unionEffect.CheckedChanged, AddressOf OnUnionEffectChanged
        RemoveHandler m_toonEffect.CheckedChanged, AddressOf OnToonEffectChanged
        RemoveHandler m_spiritEffect.CheckedChanged, AddressOf OnSpiritEffectChanged
        RemoveHandler m_ritualEffect.CheckedChanged, AddressOf OnRitualEffectChanged
        RemoveHandler m_fusionEffect.CheckedChanged, AddressOf OnFusionEffectChanged
        RemoveHandler m_normalEffect.CheckedChanged, AddressOf OnNormalEffectChanged
        RemoveHandler m_ritual.CheckedChanged, AddressOf OnRitualChanged
        RemoveHandler m_fusion.CheckedChanged, AddressOf OnFusionChanged
        RemoveHandler m_normal.CheckedChanged, AddressOf OnNormalChanged
        RemoveHandler m_groupBox.CheckedChanged, AddressOf OnGroupCheckedChanged
        ' m_bound is cleared together with m_dbs, so the batch-update guards in the menu handlers
        ' match the database state again.
        m_bound = False
        m_dbs = Nothing

        ' The children are unbound last, the reverse of Bind, where they were bound first.
        Dim obj As Control
        For Each obj In m_groupBox.Controls
            If TypeOf obj Is IDataBound Then
                CType(obj, IDataBound).Unbind()
            End If
        Next
    End Sub

    'Resets the state of the control.
    '-----------------------------------------------------------------------
    Public Sub Reset()
        ' When bound, the attached group handler carries this value into the Monsters filter and
        ' restores the context menu.
        m_groupBox.Checked = True
        ' The menu handlers are called directly, so the reset state has every attribute, effect,
        ' non-effect and type selected and all stats cleared.
        OnSelectAllAttributes(Me, EventArgs.Empty)
        OnSelectAllEffect(Me, EventArgs.Empty)
        OnSelectAllNonEffect(Me, EventArgs.Empty)
        OnSelectAllTypes(Me, EventArgs.Empty)
        OnClearAllStats(Me, EventArgs.Empty)
    End Sub

    'Clear all attributes.
    '-----------------------------------------------------------------------
    Private Sub OnClearAllAttributes( _
        ByVal sender As Object, _
        ByVal args As EventArgs) Handles m_menuClearAllAttrs.Click

        m_attributes.ClearAll()
    End Sub

    'Clear all stats.
    '-----------------------------------------------------------------------
    Private Sub OnClearAllStats( _
        ByVal sender As Object, _
        ByVal args As EventArgs) Handles m_menuClearAllStats.Click

        m_stats.ClearAll()
    End Sub

    'Clear all types.
    '-----------------------------------------------------------------------
    Private Sub OnClearAllTypes( _
        ByVal sender As Object, _
        ByVal args As EventArgs) Handles m_menuClearAllTypes.Click

        m_types.ClearAll()
    End Sub

    'Clear all effect.
    '-----------------------------------------------------------------------
    Private Sub OnClearAllEffect( _
        ByVal sender As Object, _
        ByVal args As EventArgs) Handles m_menuClearAllEffect.Click

        ' flag records whether any box actually changed. For example, if all six effect boxes are
        ' already unchecked, EndBatchUpdate(False) is passed.
        Dim flag As Boolean = False
        ' BeginBatchUpdate and EndBatchUpdate are guarded by the same m_bound test, and nothing in
        ' between changes m_bound, so they always come in pairs. Each Checked = False below fires
        ' its handler, which writes one filter flag while the batch is open.
        If m_bound Then m_dbs.ApplicationViews.BeginBatchUpdate()
        If m_normalEffect.Checked = True Then
            flag = True
            m_normalEffect.Checked = False
        End If
        If m_fusionEffect.Checked = True Then
            flag = True
            m_fusionEffect.Checked = False
        End If
        If m_ritualEffect.Checked = True Then
            flag = True
            m_ritualEffect.Checked = False
        End If
        If m_spiritEffect.Checked = True Then
            flag = True
            m_spiritEffect.Checked = False
        End If
        If m_toonEffect.Checked = True Then
            flag = True
            m_toonEffect.Checked = False
        End If
        If m_unionEffect.Checked = True Then
            flag = True
            m_unionEffect.Checked = False
        End If
        If m_bound Then m_dbs.ApplicationViews.EndBatchUpdate(flag)
    End Sub

    'Clear all non effect.
    '-----------------------------------------------------------------------
    Private Sub OnClearAllNonEffect( _
        ByVal sender As Object, _
        ByVal args As EventArgs) Handles m_menuClearAllNonEffect.Click

        ' Same pattern as OnClearAllEffect, applied to the three non-effect boxes. For example, if
        ' only Fusion is checked, one box changes and flag becomes True.
        Dim flag As Boolean = False
        If m_bound Then m_dbs.ApplicationViews.BeginBatchUpdate()
        If m_normal.Checked = True Then
            flag = True
            m_normal.Checked = False
        End If
        If m_fusion.Checked = True Then
            flag = True
            m_fusion.Checked = False
        End If
        If m_ritual.Checked = True Then
            flag = True
            m_ritual.Checked = False
        End If
        If m_bound Then m_dbs.ApplicationViews.EndBatchUpdate(flag)
    End Sub

    'Fusion changed.
    '-----------------------------------------------------------------------
    Private Sub OnFusionChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        ' This handler and the other CheckedChanged handlers are attached only in Bind, so m_dbs
        ' is set whenever they run.
        m_dbs.Filters.MonsterCards.CardTypes.Fusion = m_fusion.Checked
    End Sub

    'Fusion effect changed.
    '-----------------------------------------------------------------------
    Private Sub OnFusionEffectChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        m_dbs.Filters.MonsterCards.CardTypes.FusionEffect = m_fusionEffect.Checked
    End Sub

    'Group check changed.
    '-----------------------------------------------------------------------
    Private Sub OnGroupCheckedChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        ' The select and clear commands on the context menu are offered only while the monster
        ' group itself is enabled.
        m_dbs.Filters.Cards.Monsters = m_groupBox.Checked
        If m_groupBox.Checked Then Me.ContextMenu = m_contextMenu _
            Else Me.ContextMenu = Nothing
    End Sub

    'Normal changed.
    '-----------------------------------------------------------------------
    Private Sub OnNormalChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        m_dbs.Filters.MonsterCards.CardTypes.Normal = m_normal.Checked
    End Sub

    'Normal effect changed.
    '-----------------------------------------------------------------------
    Private Sub OnNormalEffectChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        ' The Normal Effect box maps to the filter flag named Effect, not to one named after the
        ' box.
        m_dbs.Filters.MonsterCards.CardTypes.Effect = m_normalEffect.Checked
    End Sub

    'Ritual changed.
    '-----------------------------------------------------------------------
    Private Sub OnRitualChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        m_dbs.Filters.MonsterCards.CardTypes.Ritual = m_ritual.Checked
    End Sub

    'Ritual effect changed.
    '-----------------------------------------------------------------------
    Private Sub OnRitualEffectChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        m_dbs.Filters.MonsterCards.CardTypes.RitualEffect = m_ritualEffect.Checked
    End Sub

    'Select all attributes.
    '-----------------------------------------------------------------------
    Private Sub OnSelectAllAttributes( _
        ByVal sender As Object, _
        ByVal args As EventArgs) Handles m_menuSelectAllAttrs.Click

        m_attributes.SelectAll()
    End Sub

    'Select all effect.
    '-----------------------------------------------------------------------
    Private Sub OnSelectAllEffect( _
        ByVal sender As Object, _
        ByVal args As EventArgs) Handles m_menuSelectAllEffect.Click

        ' The reverse of OnClearAllEffect: only unchecked boxes are changed, and flag is True when
        ' at least one of the six was unchecked.
        Dim flag As Boolean = False
        If m_bound Then m_dbs.ApplicationViews.BeginBatchUpdate()
        If m_normalEffect.Checked = False Then
            flag = True
            m_normalEffect.Checked = True
        End If
        If m_fusionEffect.Checked = False Then
            flag = True
            m_fusionEffect.Checked = True
        End If
        If m_ritualEffect.Checked = False Then
            flag = True
            m_ritualEffect.Checked = True
        End If
        If m_spiritEffect.Checked = False Then
            flag = True
            m_spiritEffect.Checked = True
        End If
        If m_toonEffect.Checked = False Then
            flag = True
            m_toonEffect.Checked = True
        End If
        If m_unionEffect.Checked = False Then
            flag = True
            m_unionEffect.Checked = True
        End If
        If m_bound Then m_dbs.ApplicationViews.EndBatchUpdate(flag)
    End Sub

    'Select all non effect.
    '-----------------------------------------------------------------------
    Private Sub OnSelectAllNonEffect( _
        ByVal sender As Object, _
        ByVal args As EventArgs) Handles m_menuSelectAllNonEffect.Click

        ' Three-box counterpart of OnSelectAllEffect. If all three boxes are already checked, the
        ' batch ends with False and no handler fires.
        Dim flag As Boolean = False
        If m_bound Then m_dbs.ApplicationViews.BeginBatchUpdate()
        If m_normal.Checked = False Then
            flag = True
            m_normal.Checked = True
        End If
        If m_fusion.Checked = False Then
            flag = True
            m_fusion.Checked = True
        End If
        If m_ritual.Checked = False Then
            flag = True
            m_ritual.Checked = True
        End If
        If m_bound Then m_dbs.ApplicationViews.EndBatchUpdate(flag)
    End Sub

    'Select all types.
    '-----------------------------------------------------------------------
    Private Sub OnSelectAllTypes( _
        ByVal sender As Object, _
        ByVal args As EventArgs) Handles m_menuSelectAllTypes.Click

        m_types.SelectAll()
    End Sub

    'Spirit effect changed.
    '-----------------------------------------------------------------------
    Private Sub OnSpiritEffectChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        ' The Spirit Effect box maps to the Spirit filter flag. The Toon and Union handlers below
        ' follow the same one-box, one-flag rule.
        m_dbs.Filters.MonsterCards.CardTypes.Spirit = m_spiritEffect.Checked
    End Sub

    'Toon effect changed.
    '-----------------------------------------------------------------------
    Private Sub OnToonEffectChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        ' Writes only the Toon flag; other card-type flags are left as they are.
        m_dbs.Filters.MonsterCards.CardTypes.Toon = m_toonEffect.Checked
    End Sub

    'Union effect changed.
    '-----------------------------------------------------------------------
    Private Sub OnUnionEffectChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs)

        ' Writes only the Union flag, with the same rules as the other card-type handlers.
        m_dbs.Filters.MonsterCards.CardTypes.Union = m_unionEffect.Checked
    End Sub

    'Matches state with that of the database.
    '-----------------------------------------------------------------------
    Private Sub MatchDatabaseState()
        ' The Monsters filter is read first, so the context menu below reflects the group state
        ' that came from the database.
        m_groupBox.Checked = m_dbs.Filters.Cards.Monsters
        ' The handler that shows or hides the context menu is not attached yet.
        Me.ContextMenu = If(m_groupBox.Checked, m_contextMenu, Nothing)
        ' Each box takes the database's current flag, so after Bind the screen shows the bound
        ' filters instead of the designer defaults. The same property-to-box pairing as in the
        ' handlers must be kept here, or the screen and the filters will disagree.
        m_normal.Checked = m_dbs.Filters.MonsterCards.CardTypes.Normal
        m_fusion.Checked = m_dbs.Filters.MonsterCards.CardTypes.Fusion
        m_ritual.Checked = m_dbs.Filters.MonsterCards.CardTypes.Ritual
        m_normalEffect.Checked = m_dbs.Filters.MonsterCards.CardTypes.Effect
        m_fusionEffect.Checked = m_dbs.Filters.MonsterCards.CardTypes.FusionEffect
        m_ritualEffect.Checked = m_dbs.Filters.MonsterCards.CardTypes.RitualEffect
        m_spiritEffect.Checked = m_dbs.Filters.MonsterCards.CardTypes.Spirit
        m_toonEffect.Checked = m_dbs.Filters.MonsterCards.CardTypes.Toon
        m_unionEffect.Checked = m_dbs.Filters.MonsterCards.CardTypes.Union
    End Sub

End Class
