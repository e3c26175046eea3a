Imports ZalreNo.Application.Controls
Imports ZalreNo.Application.Databases.Yugioh

Public Class CAdvancedOptions
    Inherits TransparentUserControl
    Implements IDataBound

#Region "Private Members"
    Private m_dbs As CDatabase              ' Our current database.
    Private m_bound As Boolean              ' Boolean to determine if we are bound.
#End Region

#Region "Constructor/Init"
    Public Sub New()
        MyBase.New()

        m_bound = False

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

#Region "IDataBound"
    ''' <summary>
    ''' Children are bound before m_bound is set, so if a child's Bind throws, this control stays
    ''' unbound and its handlers ignore input.
    ''' </summary>
    Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind
        ' Bind all of the child controls (ala radiogroups, other).
        For Each ctrl As Control In m_backPanel.Controls
            If TypeOf ctrl Is IDataBound Then
                CType(ctrl, IDataBound).Bind(dbs)
            End If
        Next ctrl

        ' Set our local variables.
        m_dbs = dbs
        m_bound = True
    End Sub

    ''' <summary>
    ''' True only when every IDataBound child agrees; with no such children it is True.
    ''' </summary>
    Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
        Get
            For Each ctrl As Control In m_backPanel.Controls
                If TypeOf ctrl Is IDataBound Then
                    If CType(ctrl, IDataBound).CanUnbind = False Then
                        Return False
                    End If
                End If
            Next ctrl

            Return True
        End Get
    End Property

    ''' <summary>
    ''' Own state is cleared first, and each child's failure is swallowed so the remaining children
    ''' are still unbound.
    ''' </summary>
    Public Sub Unbind() Implements IDataBound.Unbind
        ' Set our membvars to null and unbind all of our child controls.
        m_dbs = Nothing
        m_bound = False
        For Each ctrl As Control In m_backPanel.Controls
            If TypeOf ctrl Is IDataBound Then
                Try
                    CType(ctrl, IDataBound).Unbind()
                Catch
                End Try
            End If
        Next ctrl
    End Sub
#End Region

#Region "Event Handlers"
    Private Sub OnApply(ByVal sender As Object, ByVal args As System.EventArgs) Handles m_apply.Click
        ' When unbound, Apply does nothing.
        If m_bound = True Then
            ' Freeze updates to the database view.
            m_dbs.ApplicationViews.BeginBatchUpdate()

            ' Apply our filters.
            Dim changes As Boolean = m_dbs.Filters.ApplyChanges()

            ' Continue to update even if there are no changes so we at least get the results count.
            m_dbs.ApplicationViews.EndBatchUpdate(changes)
        End If
    End Sub

    Private Sub OnAutoApplyChanged(ByVal sender As Object, ByVal args As System.EventArgs) Handles m_autoApply.CheckedChanged
        ' Apply is only needed when changes are not applied automatically; the designer starts
        ' with auto-apply on and Apply disabled.
        m_apply.Enabled = Not (m_autoApply.Checked)
        If m_bound Then m_dbs.Filters.AutoApplyChanges = m_autoApply.Checked
    End Sub

    Private Sub OnNameValidate(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs) Handles m_nameContains.Validating
        If m_bound Then
            ' The text is stored as typed; CCardFilters doubles single quotes when it builds the
            ' filter.
            m_dbs.Filters.Cards.NameContains = m_nameContains.Text
        End If
    End Sub

    Private Sub OnReset(ByVal sender As Object, ByVal args As System.EventArgs) Handles m_reset.Click
        ' We use this monolithic block to prevent having to context switch a whole bunch
        If m_bound Then m_dbs.ApplicationViews.BeginBatchUpdate()
        ' The batch is ended in Finally so the views are released even if a child Reset throws.
        Try
            ' Reset our text boxes (no need to freeze the update for this)
            m_nameContains.Text = String.Empty
            ' Setting Text does not raise Validating, so the filter values are cleared directly
            ' below instead.
            m_textContains.Text = String.Empty

            If m_bound Then
                ' Reset our name/text even if we haven't changed anything.
                m_dbs.Filters.Cards.NameContains = String.Empty
                m_dbs.Filters.Cards.TextContains = String.Empty
            End If

            ' Reset our fields, avoiding the Apply method (and db refresh) in each field.
            ' This will avoid updating the database filters which we reset everytime we bind.
            m_spells.Reset()
            m_traps.Reset()
            m_monsters.Reset()
        Finally
            If m_bound Then m_dbs.ApplicationViews.EndBatchUpdate(True)
        End Try

        ' Runs after the reset batch has ended, as a batch of its own.
        OnApply(Me, EventArgs.Empty)
    End Sub

    Private Sub OnTextValidate(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs) Handles m_textContains.Validating
        If m_bound Then
            m_dbs.Filters.Cards.TextContains = m_textContains.Text
        End If
    End Sub
#End Region
End Class
