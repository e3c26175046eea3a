' Keeps the filter-building objects for cards, monster cards, series, spell cards and trap cards,
' turns each one's text into a DataView RowFilter, and pushes it onto the matching view in
' CDatabaseFilterViews. When a filter object raises FilterChanged, its handler caches the new
' string; with auto-apply on, which is the default, it also writes it to the view at once.
' Otherwise the strings wait until ApplyChanges runs or auto-apply is switched back on. The series
' filter drives two views, Series and Print.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data

Public Class CDatabaseFilters
	Public Sub New(ByVal filterViews As CDatabaseFilterViews)
		m_filterViews = filterViews
	End Sub 'New

	Public Function ApplyChanges() As Boolean
		Dim bSomeChanged As Boolean = False

		' Each call sits in its own If instead of an OrElse chain so every view is updated even
		' after one reports a change; the result is True if at least one view's filter actually
		' changed.
		If UpdateFilterView(m_filterViews.Card, m_cardFilter) Then bSomeChanged = True
		If UpdateFilterView(m_filterViews.MonsterCard, m_monsterCardFilter) Then bSomeChanged = True
		If UpdateFilterView(m_filterViews.Series, m_seriesFilter) Then bSomeChanged = True
		If UpdateFilterView(m_filterViews.Print, m_seriesFilter) Then bSomeChanged = True
		If UpdateFilterView(m_filterViews.SpellCard, m_spellCardFilter) Then bSomeChanged = True
		If UpdateFilterView(m_filterViews.TrapCard, m_trapCardFilter) Then bSomeChanged = True

		Return bSomeChanged
	End Function 'ApplyChanges

	Public Property AutoApplyChanges() As Boolean
		Get
			Return m_autoApply
		End Get
		Set(ByVal Value As Boolean)
			' Setting the same value does nothing; switching from off to on flushes the cached
			' strings through ApplyChanges, while switching off leaves the views as they are.
			If Value = m_autoApply Then Exit Property

			m_autoApply = Value
			If m_autoApply Then
				ApplyChanges()
			End If
		End Set
	End Property 'AutoApplyChanges

	Public ReadOnly Property Cards() As CCardFilters
		Get
			Return m_cards
		End Get
	End Property 'Cards

	Public ReadOnly Property MonsterCards() As CMonsterCardFilters
		Get
			Return m_monsterCards
		End Get
	End Property 'MonsterCards

	Public ReadOnly Property SeriesCodes() As CSeriesCodeFilters
		Get
			Return m_series
		End Get
	End Property 'SeriesCodes

	Public ReadOnly Property SpellCards() As CSpellCardFilters
		Get
			Return m_spellCards
		End Get
	End Property 'SpellCards

	Public ReadOnly Property TrapCards() As CTrapCardFilters
		Get
			Return m_trapCards
		End Get
	End Property 'TrapCards

	Private Sub OnCardFilterChanged() Handles m_cards.FilterChanged
		' The string is cached even when auto-apply is off, so a later ApplyChanges uses the
		' latest filter.
		m_cardFilter = m_cards.ToString()
		If m_autoApply = True Then UpdateFilterView(m_filterViews.Card, m_cardFilter)
	End Sub 'CDatabaseFilters.OnCardFilterChanged

	Private Sub OnMonsterCardFilterChanged() Handles m_monsterCards.FilterChanged
		m_monsterCardFilter = m_monsterCards.ToString()
		If m_autoApply = True Then UpdateFilterView(m_filterViews.MonsterCard, m_monsterCardFilter)
	End Sub 'CDatabaseFilters.OnMonsterCardFilterChanged

	Private Sub OnSeriesFilterChanged() Handles m_series.FilterChanged
		m_seriesFilter = m_series.ToString()
		If m_autoApply = True Then
			UpdateFilterView(m_filterViews.Series, m_seriesFilter)
			UpdateFilterView(m_filterViews.Print, m_seriesFilter)
		End If
	End Sub 'CDatabaseFilters.OnSeriesFilterChanged

	Private Sub OnSpellCardFilterChanged() Handles m_spellCards.FilterChanged
		m_spellCardFilter = m_spellCards.ToString()
		If m_autoApply = True Then UpdateFilterView(m_filterViews.SpellCard, m_spellCardFilter)
	End Sub 'CDatabaseFilters.OnSpellCardFilterChanged

	Private Sub OnTrapCardFilterChanged() Handles m_trapCards.FilterChanged
		m_trapCardFilter = m_trapCards.ToString()
		If m_autoApply = True Then UpdateFilterView(m_filterViews.TrapCard, m_trapCardFilter)
	End Sub 'CDatabaseFilters.OnTrapCardFilterChanged

	Private Shared Function UpdateFilterView(ByVal view As DataView, ByVal filter As String) As Boolean
		' Compares ignoring case, so a view whose RowFilter is "CardID = 5" and a new filter
		' "cardid = 5" count as equal: nothing is written and False is returned, sparing the view
		' a needless reset.
		If String.Compare(view.RowFilter, filter, True) = 0 Then Return False
		view.RowFilter = filter
		Return True
	End Function 'CDatabaseFilters.UpdateFilterView

	Private m_filterViews As CDatabaseFilterViews
	Private m_autoApply As Boolean = True

	Private m_cardFilter As String = String.Empty
	Private WithEvents m_cards As New CCardFilters

	Private m_monsterCardFilter As String = String.Empty
	Private WithEvents m_monsterCards As New CMonsterCardFilters

	Private m_seriesFilter As String = String.Empty
	Private WithEvents m_series As New CSeriesCodeFilters(False)

	Private m_spellCardFilter As String = String.Empty
	Private WithEvents m_spellCards As New CSpellCardFilters

	Private m_trapCardFilter As String = String.Empty
	Private WithEvents m_trapCards As New CTrapCardFilters

	Private Const NULL_CARDID_FILTER As String = "cardid is null"

End Class 'CDatabaseFilters
