Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.IO

''' <summary>
''' The Card Registry: a DataSet XML file with its inline schema. Open loads it and builds the
''' tables, the filter views, the filters and the application views, in that order.
''' </summary>
Public Class CDatabase

	'//////////////////////////////////////////////////////////////////////////
	'//	Constructors
	'//------------------------------------------------------------------------
	Public Sub New(ByVal path As String)
		m_path = path
	End Sub 'New

	'//////////////////////////////////////////////////////////////////////////
	'//	Public Properties
	'//------------------------------------------------------------------------
	Public ReadOnly Property ApplicationViews() As CDatabaseApplicationViews
		Get
			Return m_appViews
		End Get
	End Property 'ApplicationViews

	Public ReadOnly Property Filters() As CDatabaseFilters
		Get
			Return m_filters
		End Get
	End Property 'Filters

	Public ReadOnly Property Tables() As CDatabaseTables
		Get
			Return m_tables
		End Get
	End Property 'Tables

	'//////////////////////////////////////////////////////////////////////////
	'//	Public Methods
	'//------------------------------------------------------------------------
	''' <summary>
	''' Loads the registry. A missing file, one that is not XML and one without the registry's
	''' tables all throw. The registry is only read: create is False from every caller and
	''' never makes a file.
	''' </summary>
	Public Sub Open(ByVal create As Boolean)
		Dim ds As New DataSet

		' Only what the inline schema describes is read, so XML of any other kind loads no
		' tables.
		ds.ReadXml(m_path, XmlReadMode.ReadSchema)

		m_tables = New CDatabaseTables(ds)
		If IsNothing(m_tables.Card) OrElse IsNothing(m_tables.MonsterCard) OrElse _
			IsNothing(m_tables.SpellCard) OrElse IsNothing(m_tables.TrapCard) OrElse _
			IsNothing(m_tables.Print) OrElse IsNothing(m_tables.Series) OrElse _
			IsNothing(m_tables.RestrictionList) OrElse IsNothing(m_tables.RestrictionListCards) Then
			Throw New InvalidDataException("The file is not a Card Registry: " & m_path)
		End If

		m_filterViews = New CDatabaseFilterViews(m_tables)
		m_filters = New CDatabaseFilters(m_filterViews)
		m_appViews = New CDatabaseApplicationViews(m_tables, m_filterViews)
		m_cardsByName = New DataView(m_tables.Card, String.Empty, COLUMN_NAME, DataViewRowState.CurrentRows)
		m_ds = ds
	End Sub 'Open

	Public Sub Close()
		m_ds.Dispose()
		m_ds = Nothing
	End Sub 'Close

	''' <summary>
	''' The id of the card with this name, ignoring case, or Guid.Empty.
	''' </summary>
	Public Function LookupCardID(ByVal name As String) As Guid
		Dim i As Integer = m_cardsByName.Find(name)

		If i < 0 Then Return Guid.Empty
		Return CType(m_cardsByName(i)(COLUMN_CARDID), Guid)
	End Function 'LookupCardID

	''' <summary>
	''' Nothing for an unknown card.
	''' </summary>
	Public Function GetCardDisplayInfo(ByVal cardid As Guid) As CCardDisplayInfo
		Dim row As DataRow = m_tables.Card.Rows.Find(cardid)

		If IsNothing(row) Then Return Nothing
		Return New CCardDisplayInfo(cardid, CStr(row(COLUMN_NAME)), GetCardColor(row))
	End Function 'GetCardDisplayInfo

	'//////////////////////////////////////////////////////////////////////////
	'//  Private Methods
	'//------------------------------------------------------------------------
	''' <summary>
	''' Spells are green and traps pink. Monsters are taken in the order of CCardStats: normal
	''' yellow, fusion purple, ritual blue, any other orange.
	''' </summary>
	Private Shared Function GetCardColor(ByVal card As DataRow) As Constants.CardColor
		Dim monsters() As DataRow

		Select Case CStr(card(COLUMN_TYPE)).ToLower()
			Case TYPE_SPELL
				Return Constants.CardColor.Green
			Case TYPE_TRAP
				Return Constants.CardColor.Pink
		End Select

		monsters = card.GetChildRows(RELATION_MONSTER_CARD_TO_CARD)
		If monsters.Length = 0 Then Return Constants.CardColor.Orange
		If CBool(monsters(0)(COLUMN_ISNORMAL)) Then Return Constants.CardColor.Yellow
		If CBool(monsters(0)(COLUMN_ISFUSION)) Then Return Constants.CardColor.Purple
		If CBool(monsters(0)(COLUMN_ISRITUAL)) Then Return Constants.CardColor.Blue
		Return Constants.CardColor.Orange
	End Function 'GetCardColor

	'//////////////////////////////////////////////////////////////////////////
	'//	Members
	'//------------------------------------------------------------------------
	Private Const COLUMN_CARDID As String = "cardid"
	Private Const COLUMN_ISFUSION As String = "isFusion"
	Private Const COLUMN_ISNORMAL As String = "isNormal"
	Private Const COLUMN_ISRITUAL As String = "isRitual"
	Private Const COLUMN_NAME As String = "name"
	Private Const COLUMN_TYPE As String = "type"
	Private Const RELATION_MONSTER_CARD_TO_CARD As String = "monster_card_to_card"
	Private Const TYPE_SPELL As String = "spell"
	Private Const TYPE_TRAP As String = "trap"

	Private m_path As String
	Private m_ds As DataSet
	Private m_tables As CDatabaseTables
	Private m_filterViews As CDatabaseFilterViews
	Private m_filters As CDatabaseFilters
	Private m_appViews As CDatabaseApplicationViews
	''' <summary>
	''' All cards sorted by name, for LookupCardID.
	''' </summary>
	Private m_cardsByName As DataView

End Class 'CDatabase
