' Looks up the card-database tables in a loaded DataSet by fixed names once, at construction, and
' hands them out through read-only properties; CDatabaseFilterViews builds its views from these.
' The DataSet must already hold the tables, because a name with no match makes the lookup return
' Nothing and the matching property then returns Nothing too.
Option Strict On
Option Explicit On

Imports System
Imports System.Data

Public Class CDatabaseTables

	'//////////////////////////////////////////////////////////////////////////
	'//	Constructors
	'//------------------------------------------------------------------------
	Friend Sub New(ByVal ds As DataSet)
		m_dtCard = ds.Tables(TABLE_CARD)

		m_dtMonsterCard = ds.Tables(TABLE_MONSTER_CARD)

		m_dtPrint = ds.Tables(TABLE_PRINT)

		' The two restriction-list tables are exposed here only; CDatabaseFilterViews makes no
		' view over them.
		m_dtResList = ds.Tables(TABLE_RESLIST)
		m_dtResListCards = ds.Tables(TABLE_RESLIST_CARDS)

		m_dtSeries = ds.Tables(TABLE_SERIES)

		m_dtSpellCard = ds.Tables(TABLE_SPELL_CARD)

		m_dtTrapCard = ds.Tables(TABLE_TRAP_CARD)
	End Sub

	'//////////////////////////////////////////////////////////////////////////
	'//	Public Properties
	'//------------------------------------------------------------------------
	Public ReadOnly Property Card() As DataTable
		Get
			Return m_dtCard
		End Get
	End Property

	Public ReadOnly Property MonsterCard() As DataTable
		Get
			Return m_dtMonsterCard
		End Get
	End Property

	Public ReadOnly Property RestrictionList() As DataTable
		Get
			Return m_dtResList
		End Get
	End Property

	Public ReadOnly Property RestrictionListCards() As DataTable
		Get
			Return m_dtResListCards
		End Get
	End Property

	Public ReadOnly Property Print() As DataTable
		Get
			Return m_dtPrint
		End Get
	End Property

	Public ReadOnly Property Series() As DataTable
		Get
			Return m_dtSeries
		End Get
	End Property

	Public ReadOnly Property SpellCard() As DataTable
		Get
			Return m_dtSpellCard
		End Get
	End Property

	Public ReadOnly Property TrapCard() As DataTable
		Get
			Return m_dtTrapCard
		End Get
	End Property

	'//////////////////////////////////////////////////////////////////////////
	'//	Members
	'//------------------------------------------------------------------------
	Private Const TABLE_CARD As String = "CARD"
	Private Const TABLE_MONSTER_CARD As String = "MONSTER_CARD"
	Private Const TABLE_PRINT As String = "PRINT"
	Private Const TABLE_RESLIST As String = "RESTRICTIONLIST"
	Private Const TABLE_RESLIST_CARDS As String = "RESTRICTIONLIST_CARDS"
	Private Const TABLE_SERIES As String = "SERIES"
	Private Const TABLE_SPELL_CARD As String = "SPELL_CARD"
	Private Const TABLE_TRAP_CARD As String = "TRAP_CARD"

	''' <summary>
	''' References are captured once, so a table swapped into the DataSet later is not seen through
	''' these fields.
	''' </summary>
	Private m_dtCard As DataTable
	Private m_dtMonsterCard As DataTable
	Private m_dtPrint As DataTable
	Private m_dtResList As DataTable
	Private m_dtResListCards As DataTable
	Private m_dtSeries As DataTable
	Private m_dtSpellCard As DataTable
	Private m_dtTrapCard As DataTable

End Class
