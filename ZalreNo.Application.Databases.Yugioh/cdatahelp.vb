Option Strict On
Option Explicit On

Imports System
Imports System.Collections
Imports System.Data

''' <summary>
''' Shared helpers for ArrayLists: build one from a view column, or intersect or merge two lists
''' sorted by the same comparer.
''' </summary>
Public Class CDataHelp
	Public Class _GenericComparer
		Implements IComparer

		''' <summary>
		''' x must implement IComparable, and y goes straight to x.CompareTo, so both need
		''' compatible types. A Nothing x throws.
		''' </summary>
		Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
			Dim result As IComparable
			result = CType(x, IComparable)
			Return result.CompareTo(y)
		End Function
	End Class 'CDataHelp._GenericComparer

	Public Class _GenericDescComparer
		Implements IComparer

		Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
			Dim result As IComparable
			result = CType(x, IComparable)
			' Reverses CompareTo. For example, 3 against 5 gives 1.
			Return -result.CompareTo(y)
		End Function
	End Class 'CDataHelp._GenericDescComparer

	''' <summary>
	''' Values come in the view's current sort and filter order. DBNull values are kept.
	''' </summary>
	Public Shared Function BuildArrayListFromViewColumn(ByVal view As DataView, ByVal col As String) As ArrayList

		Dim al As ArrayList
		Dim dc As DataColumn
		Dim i As Integer

		dc = view.Table.Columns(col)
		al = New ArrayList(view.Count)
		For i = 0 To view.Count - 1
			al.Add(view(i).Row.Item(dc))
		Next

		Return al
	End Function 'CDataHelp.BuildArrayListFromViewColumn

	''' <summary>
	''' Returns the left items that have an equal item on the right, walking each list once.
	''' Each right item matches at most one left item, so left {1,1,2} and right {1,2} give
	''' {1,2}. With sort True, both inputs are sorted in place. With False, they must already be
	''' in comparer order or matches are missed.
	''' </summary>
	Public Shared Function MatchArrayLists(ByVal left As ArrayList, ByVal right As ArrayList, ByVal comparer As IComparer, Optional ByVal sort As Boolean = True) As ArrayList
		Dim irow As Integer = 0
		Dim leftCount As Integer
		Dim result As ArrayList
		Dim rightCount As Integer
		Dim irowRight As Integer = 0
		Dim rowLeft As Object
		Dim rowRight As Object
		Dim comparison As Integer

		If sort = True Then
			left.Sort(comparer)
			right.Sort(comparer)
		End If

		leftCount = left.Count
		rightCount = right.Count

		result = New ArrayList(Math.Max(leftCount, rightCount))
		While irow < leftCount AndAlso irowRight < rightCount

			rowLeft = left(irow)
			rowRight = right(irowRight)
			comparison = comparer.Compare(rowLeft, rowRight)

			If comparison < 0 Then
				' the left row is smaller; go to the next left row
				irow = irow + 1
			ElseIf comparison = 0 Then
				' they are the same, and should be added
				result.Add(rowLeft)
				irow = irow + 1
				irowRight = irowRight + 1
			Else
				' the right row is smaller; go to the next right row
				irowRight = irowRight + 1
			End If
		End While

		Return result
	End Function 'CDataHelp.MatchArrayLists

	''' <summary>
	''' Like MatchArrayLists, but after each match it also takes the following left items that
	''' dupeComparer calls equal. For example, left {1,1,2} and right {1,2} give {1,1,2}.
	''' Sorting by comparer must put those items next to each other.
	''' </summary>
	Public Shared Function MatchArrayListsWithLeftDupe(ByVal left As ArrayList, ByVal right As ArrayList, ByVal comparer As IComparer, ByVal dupeComparer As IComparer, Optional ByVal sort As Boolean = True) As ArrayList
		Dim irow As Integer = 0
		Dim leftCount As Integer
		Dim result As ArrayList
		Dim rightCount As Integer
		Dim irowRight As Integer = 0
		Dim rowLeft As Object
		Dim rowRight As Object
		Dim comparison As Integer

		If sort = True Then
			left.Sort(comparer)
			right.Sort(comparer)
		End If

		leftCount = left.Count
		rightCount = right.Count

		result = New ArrayList(Math.Max(leftCount, rightCount))
		While irow < leftCount AndAlso irowRight < rightCount

			rowLeft = left(irow)
			rowRight = right(irowRight)
			comparison = comparer.Compare(rowLeft, rowRight)

			If comparison < 0 Then
				' the left row is smaller; go to the next left row
				irow = irow + 1
			ElseIf comparison = 0 Then
				' they are the same, so the left row is added
				result.Add(rowLeft)

				' get ready for the next right row, we are done with this one
				irowRight = irowRight + 1

				' go to the next left row, and add the following left rows that match it
				irow = irow + 1
				' Each item is compared with the first matched item, not the one before it,
				' and the run stops at the first item that differs.
				While (irow < leftCount) AndAlso 0 = dupeComparer.Compare(rowLeft, left(irow))
					result.Add(left(irow))
					irow = irow + 1
				End While
			Else
				' the right row is smaller; go to the next right row
				irowRight = irowRight + 1
			End If

		End While

		Return result
	End Function 'CDataHelp.MatchArrayListsWithLeftDupe

	''' <summary>
	''' Sorted merge that keeps every item from both lists: {1,3} and {2,3} give {1,2,3,3}.
	''' Input sorting works as in MatchArrayLists.
	''' </summary>
	Public Shared Function MergeArrayLists(ByVal left As ArrayList, ByVal right As ArrayList, ByVal comparer As IComparer, Optional ByVal sort As Boolean = True) As ArrayList
		Dim irow As Integer = 0
		Dim leftCount As Integer
		Dim result As ArrayList
		Dim rightCount As Integer
		Dim irowRight As Integer = 0
		Dim rowLeft As Object
		Dim rowRight As Object

		If sort = True Then
			left.Sort(comparer)
			right.Sort(comparer)
		End If

		leftCount = left.Count
		rightCount = right.Count

		result = New ArrayList((leftCount + rightCount))
		While irow < leftCount AndAlso irowRight < rightCount

			rowLeft = left(irow)
			rowRight = right(irowRight)
			' On ties the left item is taken first, so equal items keep left-before-right
			' order.
			If comparer.Compare(rowLeft, rowRight) <= 0 Then
				' add the row to the output and proceed to the next left row
				result.Add(rowLeft)
				irow = irow + 1
			Else
				' add the row to the output and proceed to the next right row
				result.Add(rowRight)
				irowRight = irowRight + 1
			End If

		End While

		' add any remaining left rows to the output
		For irow = irow To leftCount - 1
			' At most one of the two tail loops adds anything, because the merge loop stops
			' only when one list is used up.
			result.Add(left(irow))
		Next
		' add any remaining right rows to the output
		For irowRight = irowRight To rightCount - 1
			result.Add(right(irowRight))
		Next

		Return result
	End Function 'CDataHelp.MergeArrayLists

	Public Shared ReadOnly Property GenericComparer() As _GenericComparer
		Get
			Return s_comparer
		End Get
	End Property 'CDataHelp.GenericComparer

	Public Shared ReadOnly Property GenericDescComparer() As _GenericDescComparer
		Get
			Return s_descComparer
		End Get
	End Property 'CDataHelp.GenericDescComparer

	''' <summary>
	''' One shared instance of each comparer. They hold no state.
	''' </summary>
	Private Shared s_comparer As New _GenericComparer
	Private Shared s_descComparer As New _GenericDescComparer

End Class 'CDataHelp
