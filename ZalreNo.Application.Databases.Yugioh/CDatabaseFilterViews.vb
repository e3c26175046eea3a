' Wraps six of the tables from CDatabaseTables in DataViews, each sorted by its key column, and
' hands them out through read-only properties so other code binds to and filters the views rather
' than the raw tables. CDatabaseFilters writes RowFilter strings onto these same views. Every
' change reported by any of the six views is funneled into this object's single ListChanged event,
' so one subscription hears about all of them.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data

Public Class CDatabaseFilterViews

	'//////////////////////////////////////////////////////////////////////////
	'//	Events
	'//------------------------------------------------------------------------
	Event ListChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs)

	'//////////////////////////////////////////////////////////////////////////
	'//  Constructors
	'//------------------------------------------------------------------------
	Friend Sub New(ByVal tables As CDatabaseTables)

		' Each view is wired the same way: sort on its key column, then route its ListChanged to
		' OnAnyListChanged. The restriction-list tables get no view here.
		m_dvCard = New DataView(tables.Card)
		m_dvCard.Sort = COLUMN_CARDID
		AddHandler m_dvCard.ListChanged, AddressOf OnAnyListChanged

		m_dvMonsterCard = New DataView(tables.MonsterCard)
		m_dvMonsterCard.Sort = COLUMN_CARDID
		AddHandler m_dvMonsterCard.ListChanged, AddressOf OnAnyListChanged

		m_dvPrint = New DataView(tables.Print)
		m_dvPrint.Sort = COLUMN_CARDID
		AddHandler m_dvPrint.ListChanged, AddressOf OnAnyListChanged

		' Series is the only view keyed by seriesid; the other five sort on cardid.
		m_dvSeries = New DataView(tables.Series)
		m_dvSeries.Sort = COLUMN_SERIESID
		AddHandler m_dvSeries.ListChanged, AddressOf OnAnyListChanged

		m_dvSpellCard = New DataView(tables.SpellCard)
		m_dvSpellCard.Sort = COLUMN_CARDID
		AddHandler m_dvSpellCard.ListChanged, AddressOf OnAnyListChanged

		m_dvTrapCard = New DataView(tables.TrapCard)
		m_dvTrapCard.Sort = COLUMN_CARDID
		AddHandler m_dvTrapCard.ListChanged, AddressOf OnAnyListChanged

	End Sub 'New

	'//////////////////////////////////////////////////////////////////////////
	'//	Public Properties
	'//------------------------------------------------------------------------
	Public ReadOnly Property Card() As DataView
		Get
			Return m_dvCard
		End Get
	End Property 'Card

	Public ReadOnly Property MonsterCard() As DataView
		Get
			Return m_dvMonsterCard
		End Get
	End Property 'MonsterCard

	Public ReadOnly Property Print() As DataView
		Get
			Return m_dvPrint
		End Get
	End Property 'Print

	Public ReadOnly Property Series() As DataView
		Get
			Return m_dvSeries
		End Get
	End Property 'Series

	Public ReadOnly Property SpellCard() As DataView
		Get
			Return m_dvSpellCard
		End Get
	End Property 'SpellCard

	Public ReadOnly Property TrapCard() As DataView
		Get
			Return m_dvTrapCard
		End Get
	End Property 'TrapCard

	'//////////////////////////////////////////////////////////////////////////
	'//  Private Methods
	'//------------------------------------------------------------------------
	Private Sub OnAnyListChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs)
		' Drops the original sender and change details and always reports a Reset at index 0 with
		' this object as sender, so listeners must reload everything rather than patch single
		' rows. A RowFilter change made by CDatabaseFilters reaches listeners through this path.
		RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
	End Sub 'OnAnyListChanged

	'//////////////////////////////////////////////////////////////////////////
	'//  Private Properties
	'//------------------------------------------------------------------------
	Private WithEvents m_dvCard As DataView
	Private WithEvents m_dvMonsterCard As DataView
	Private WithEvents m_dvPrint As DataView
	Private WithEvents m_dvSeries As DataView
	Private WithEvents m_dvSpellCard As DataView
	Private WithEvents m_dvTrapCard As DataView

	'//////////////////////////////////////////////////////////////////////////
	'//  Members
	'//------------------------------------------------------------------------
	Private Const COLUMN_CARDID As String = "cardid"
	Private Const COLUMN_SERIESID As String = "seriesid"

End Class 'CDatabaseFilterViews
