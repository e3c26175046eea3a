Option Strict On
Option Explicit On

Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Data

''' <summary>
''' The lists the program shows. A card is visible when it passes the card filter and its
''' monster, spell or trap filter; Print holds the prints of visible cards that pass the series
''' filter, in cardid order. The lists are rebuilt when a filter view changes, or once at the
''' end of the outermost batch.
''' </summary>
Public Class CDatabaseApplicationViews

	'//////////////////////////////////////////////////////////////////////////
	'//	Events
	'//------------------------------------------------------------------------
	''' <summary>
	''' Raised after Card and Print are rebuilt and have raised their own ListChanged.
	''' </summary>
	Event ListChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs)

	'//////////////////////////////////////////////////////////////////////////
	'//  Constructors
	'//------------------------------------------------------------------------
	Friend Sub New(ByVal tables As CDatabaseTables, ByVal filterViews As CDatabaseFilterViews)
		m_filterViews = filterViews
		m_card = New CApplicationRowView(tables.Card)
		m_print = New CApplicationRowView(tables.Print)

		Rebuild()
		AddHandler m_filterViews.ListChanged, AddressOf OnFilterViewsChanged
	End Sub 'New

	'//////////////////////////////////////////////////////////////////////////
	'//	Public Properties
	'//------------------------------------------------------------------------
	Public ReadOnly Property Card() As CApplicationRowView
		Get
			Return m_card
		End Get
	End Property 'Card

	Public ReadOnly Property Print() As CApplicationRowView
		Get
			Return m_print
		End Get
	End Property 'Print

	'//////////////////////////////////////////////////////////////////////////
	'//	Public Methods
	'//------------------------------------------------------------------------
	''' <summary>
	''' Holds back rebuilding until the matching EndBatchUpdate. Batches nest.
	''' </summary>
	Public Sub BeginBatchUpdate()
		m_batchDepth += 1
	End Sub 'BeginBatchUpdate

	''' <summary>
	''' Ends a batch. The lists are rebuilt once, at the end of the outermost batch, when any
	''' batch in it was ended with changed True or a filter view changed meanwhile.
	''' </summary>
	Public Sub EndBatchUpdate(ByVal changed As Boolean)
		If changed Then m_batchChanged = True
		m_batchDepth -= 1
		If m_batchDepth > 0 OrElse Not m_batchChanged Then Exit Sub

		m_batchChanged = False
		Rebuild()
	End Sub 'EndBatchUpdate

	Public Function IsCardVisible(ByVal cardid As Guid) As Boolean
		Return m_visibleIds.BinarySearch(cardid, CDataHelp.GenericComparer) >= 0
	End Function 'IsCardVisible

	'//////////////////////////////////////////////////////////////////////////
	'//  Private Methods
	'//------------------------------------------------------------------------
	Private Sub OnFilterViewsChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs)
		If m_batchDepth > 0 Then
			m_batchChanged = True
		Else
			Rebuild()
		End If
	End Sub 'OnFilterViewsChanged

	Private Sub Rebuild()
		Dim ids As ArrayList
		Dim args As New ListChangedEventArgs(ListChangedType.Reset, 0)

		' Every filter view is sorted by cardid, so the id lists are merged and matched as they
		' come, without sorting.
		ids = CDataHelp.MergeArrayLists( _
			CDataHelp.BuildArrayListFromViewColumn(m_filterViews.MonsterCard, COLUMN_CARDID), _
			CDataHelp.BuildArrayListFromViewColumn(m_filterViews.SpellCard, COLUMN_CARDID), _
			CDataHelp.GenericComparer, False)
		ids = CDataHelp.MergeArrayLists(ids, _
			CDataHelp.BuildArrayListFromViewColumn(m_filterViews.TrapCard, COLUMN_CARDID), _
			CDataHelp.GenericComparer, False)
		m_visibleIds = CDataHelp.MatchArrayLists( _
			CDataHelp.BuildArrayListFromViewColumn(m_filterViews.Card, COLUMN_CARDID), ids, _
			CDataHelp.GenericComparer, False)

		m_card.SetRows(CDataHelp.MatchArrayLists(BuildRowList(m_filterViews.Card), m_visibleIds, s_cardidComparer, False))
		' A card has several prints, so every print row that follows a match is kept.
		m_print.SetRows(CDataHelp.MatchArrayListsWithLeftDupe(BuildRowList(m_filterViews.Print), m_visibleIds, s_cardidComparer, s_cardidComparer, False))

		m_card.RaiseListChanged(args)
		m_print.RaiseListChanged(args)
		RaiseEvent ListChanged(Me, args)
	End Sub 'Rebuild

	Private Shared Function BuildRowList(ByVal view As DataView) As ArrayList
		Dim al As New ArrayList(view.Count)
		Dim i As Integer

		For i = 0 To view.Count - 1
			al.Add(view(i).Row)
		Next

		Return al
	End Function 'BuildRowList

	'//////////////////////////////////////////////////////////////////////////
	'//  Classes
	'//------------------------------------------------------------------------
	''' <summary>
	''' Compares cardids, taking a DataRow's cardid column for the row, so rows of any table
	''' with that column are matched with each other and with Guids.
	''' </summary>
	Private Class CardidComparer
		Implements IComparer

		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
			Return CDataHelp.GenericComparer.Compare(CardidOf(x), CardidOf(y))
		End Function 'CardidComparer.Compare

		Private Shared Function CardidOf(ByVal item As Object) As Object
			If TypeOf item Is DataRow Then Return CType(item, DataRow)(COLUMN_CARDID)
			Return item
		End Function 'CardidComparer.CardidOf
	End Class 'CardidComparer

	'//////////////////////////////////////////////////////////////////////////
	'//  Members
	'//------------------------------------------------------------------------
	Private Const COLUMN_CARDID As String = "cardid"

	Private Shared s_cardidComparer As New CardidComparer

	Private m_filterViews As CDatabaseFilterViews
	Private m_card As CApplicationRowView
	Private m_print As CApplicationRowView
	''' <summary>
	''' Ids of the visible cards, ascending, for IsCardVisible.
	''' </summary>
	Private m_visibleIds As ArrayList
	Private m_batchDepth As Integer = 0
	Private m_batchChanged As Boolean = False

End Class 'CDatabaseApplicationViews

''' <summary>
''' One list of CDatabaseApplicationViews: read-only rows of one table, replaced as a whole on
''' each rebuild.
''' </summary>
Public Class CApplicationRowView
	Inherits CDataRowView

	Friend Sub New(ByVal table As DataTable)
		MyBase.New(table)
	End Sub 'New

	''' <summary>
	''' A new list replaces the old one, so an enumerator taken before keeps its own rows.
	''' </summary>
	Friend Sub SetRows(ByVal rows As ArrayList)
		m_rows = rows
	End Sub 'CApplicationRowView.SetRows

	Friend Sub RaiseListChanged(ByVal args As ListChangedEventArgs)
		ViewStateChanged(args)
	End Sub 'CApplicationRowView.RaiseListChanged

End Class 'CApplicationRowView
