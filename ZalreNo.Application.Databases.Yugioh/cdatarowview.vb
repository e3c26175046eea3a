' Provides a read-only, sortable list of DataRows that data-bound controls can show column by
' column. CDataRowView is an abstract IBindingList over an ArrayList of rows; derived classes fill
' the protected m_rows and call ViewStateChanged to raise ListChanged. Through ITypedList it
' describes each table column with a CDataRowViewRowPD, which reads and writes a row's cell for
' that column, and ApplySort orders the rows in place with the nested RowComparer. Every mutating
' list member throws InvalidOperationException.
Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.ComponentModel

''' <summary>
''' Property descriptor for one DataColumn that treats each list item as a DataRow; any other
''' component makes the CType casts below throw InvalidCastException.
''' </summary>
Public Class CDataRowViewRowPD
	Inherits System.ComponentModel.PropertyDescriptor

	'//////////////////////////////////////////////////////////////////////////
	'//	Constructors
	'//------------------------------------------------------------------------
	Public Sub New(ByVal dc As DataColumn)
		' The column name becomes the property name, which is what ApplySort later uses to find
		' the column again.
		MyBase.New(dc.ColumnName, Nothing)

		m_dc = dc
	End Sub

	'//////////////////////////////////////////////////////////////////////////
	'//	Public + Protected Methods
	'//------------------------------------------------------------------------
	Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
		Return False
	End Function 'CDataRowViewRowPD.CanResetValue

	Public Overrides ReadOnly Property ComponentType() As System.Type
		Get
			Return GetType(DataRow)
		End Get
	End Property 'CDataRowViewRowPD.ComponentType

	Public Overrides Function GetValue(ByVal component As Object) As Object
		' Returns the raw cell, so a null cell comes back as DBNull.Value, not Nothing.
		Return CType(component, DataRow)(m_dc)
	End Function 'CDataRowViewRowPD.GetValue

	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			Return m_dc.ReadOnly
		End Get
	End Property 'CDataRowViewRowPD.IsReadOnly

	Public Overrides ReadOnly Property PropertyType() As System.Type
		Get
			Return m_dc.DataType
		End Get
	End Property 'CDataRowViewRowPD.PropertyType

	Public Overrides Sub ResetValue(ByVal component As Object)
		CType(component, DataRow)(m_dc) = m_dc.DefaultValue
	End Sub 'CDataRowViewRowPD.ResetValue

	Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
		' Assigns straight into the row, so the DataTable's type and read-only checks apply and
		' can throw here.
		CType(component, DataRow)(m_dc) = value
	End Sub 'CDataRowViewRowPD.SetValue

	Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
		Return False
	End Function 'CDataRowViewRowPD.ShouldSerializeValue

	'//////////////////////////////////////////////////////////////////////////
	'//	Private Members
	'//------------------------------------------------------------------------
	Private m_dc As DataColumn
End Class 'CDataRowViewRowPD

''' <summary>
''' m_rows must hold only DataRows of m_table, since RowComparer and the descriptors cast each item
''' to DataRow and index it with m_table's columns.
''' </summary>
Public MustInherit Class CDataRowView
	Implements IBindingList
	Implements ITypedList

#Region " Members "
	Public Event ListChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs) Implements IBindingList.ListChanged
#End Region 'Members

#Region " Constructor "
	''' <summary>
	''' Keeps the caller's ArrayList itself, not a copy, so ApplySort reorders the caller's list and
	''' later changes by the caller show up here.
	''' </summary>
	Protected Sub New(ByVal table As DataTable, ByVal list As ArrayList)
		m_table = table
		m_rows = list
	End Sub

	Protected Sub New(ByVal table As DataTable)
		m_table = table
		m_rows = New ArrayList
	End Sub

#End Region 'Constructor

#Region " IList Methods "
	Public Overridable Sub CopyTo(ByVal rg As System.Array, ByVal index As Integer) Implements ICollection.CopyTo
		m_rows.CopyTo(rg, index)
	End Sub 'CDataRowView.CopyTo

	Public Overridable ReadOnly Property Count() As Integer Implements ICollection.Count
		Get
			Return m_rows.Count
		End Get
	End Property 'CDataRowView.Count

	Public Overridable ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
		Get
			Return False
		End Get
	End Property 'CDataRowView.IsSynchronized

	Public Overridable ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
		Get
			Return Me
		End Get
	End Property 'CDataRowView.SyncRoot

	Public Overridable Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		Return m_rows.GetEnumerator
	End Function 'CDataRowView.GetEnumerator

	Public Overridable Function Add(ByVal value As Object) As Integer Implements IList.Add
		Throw New InvalidOperationException("CDataRowViews are read-only")
	End Function 'CDataRowView.Add

	Public Overridable Sub Clear() Implements IList.Clear
		Throw New InvalidOperationException("CDataRowViews are read-only")
	End Sub 'CDataRowView.Clear

	Public Overridable Function Contains(ByVal value As Object) As Boolean Implements IList.Contains
		' Non-DataRow values are rejected up front, giving False here and -1 from IndexOf.
		If Not TypeOf value Is System.Data.DataRow Then Return False
		Return m_rows.Contains(value)
	End Function 'CDataRowView.Contains

	Public Overridable Function IndexOf(ByVal value As Object) As Integer Implements IList.IndexOf
		If Not TypeOf value Is System.Data.DataRow Then Return -1
		Return m_rows.IndexOf(value)
	End Function 'CDataRowView.IndexOf

	Public Overridable Sub Insert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert
		Throw New InvalidOperationException("CDataRowViews are read-only")
	End Sub 'CDataRowView.Insert

	Public Overridable Sub Remove(ByVal value As Object) Implements IList.Remove
		Throw New InvalidOperationException("CDataRowViews are read-only")
	End Sub 'CDataRowView.Remove

	Public Overridable Sub RemoveAt(ByVal index As Integer) Implements IList.RemoveAt
		Throw New InvalidOperationException("CDataRowViews are read-only")
	End Sub 'CDataRowView.RemoveAt

	Public Overridable ReadOnly Property IsFixedSize() As Boolean Implements IList.IsFixedSize
		Get
			Return True
		End Get
	End Property 'CDataRowView.IsFixedSize

	Public Overridable ReadOnly Property IsReadOnly() As Boolean Implements IList.IsReadOnly
		Get
			Return True
		End Get
	End Property 'CDataRowView.IsReadOnly

	''' <summary>
	''' An index outside 0 to Count - 1 throws from the ArrayList; writes always throw.
	''' </summary>
	Default Public Overridable Property IList_Item(ByVal index As Integer) As Object Implements IList.Item
		Get
			Return m_rows(index)
		End Get
		Set(ByVal value As Object)
			Throw New InvalidOperationException("CDataRowViews are read-only")
		End Set
	End Property 'CDataRowView.IList_Item

#End Region 'IList Methods

#Region " IBindingList Methods "
	''' <summary>
	''' No index is kept, so AddIndex and RemoveIndex have no effect.
	''' </summary>
	Public Sub AddIndex(ByVal prop As System.ComponentModel.PropertyDescriptor) Implements IBindingList.AddIndex
	End Sub 'CDataRowView.AddIndex

	Public Function AddNew() As Object Implements IBindingList.AddNew
		Throw New InvalidOperationException("CDataRowViews are read-only")
	End Function 'CDataRowView.AddNew

	Public Sub ApplySort(ByVal prop As System.ComponentModel.PropertyDescriptor, ByVal dir As System.ComponentModel.ListSortDirection) Implements IBindingList.ApplySort
		Dim dc As DataColumn
		Dim comparer As RowComparer

		' The descriptor is matched only by name against this table's columns; an unknown name
		' leaves the rows and sort state untouched, and a Nothing prop throws on .Name.
		dc = m_table.Columns((prop).Name)
		If IsNothing(dc) Then Exit Sub

		comparer = New RowComparer(dc, dir)
		' ArrayList.Sort is not stable, so rows with equal keys may change their relative order;
		' this method raises no ListChanged itself.
		m_rows.Sort(comparer)

		m_sorted = True
		m_sortOrder = dir
		' Stores a fresh descriptor built from the found column rather than the prop passed in.
		m_sortProperty = New CDataRowViewRowPD(dc)
	End Sub 'CDataRowView.ApplySort

	Public Function Find(ByVal prop As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements IBindingList.Find
		Throw New InvalidOperationException("Not implemented yet")
	End Function 'CDataRowView.Find

	Public Sub RemoveIndex(ByVal prop As System.ComponentModel.PropertyDescriptor) Implements IBindingList.RemoveIndex
	End Sub 'CDataRowView.RemoveIndex

	Public Sub RemoveSort() Implements IBindingList.RemoveSort
	End Sub 'CDataRowView.RemoveSort

	Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
		Get
			Return m_sorted
		End Get
	End Property

	Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
		Get
			Return m_sortOrder
		End Get
	End Property

	Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
		Get
			' Reports Nothing until a sort has been applied.
			If m_sorted = False Then Return Nothing
			Return m_sortProperty
		End Get
	End Property

	Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
		Get
			' Notifications come only from ViewStateChanged, which derived classes call.
			Return True
		End Get
	End Property

	Public ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
		Get
			Return True
		End Get
	End Property
#End Region 'IBindingList Methods

#Region " ITypedList Methods "
	Public Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties
		Dim dc As DataColumn
		Dim descriptors As PropertyDescriptorCollection

		' Starts from an empty, writable collection and adds one descriptor per column in table
		' order; listAccessors is ignored, so no nested lists are described.
		descriptors = New PropertyDescriptorCollection(CType(Nothing, PropertyDescriptor()))
		For Each dc In m_table.Columns
			descriptors.Add(New CDataRowViewRowPD(dc))
		Next

		Return descriptors
	End Function

	Public Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
		Return m_table.TableName
	End Function
#End Region 'ITypedList Methods

#Region " Protected Methods "
	''' <summary>
	''' Derived classes pass whatever ListChangedEventArgs describes their change to m_rows.
	''' </summary>
	Protected Sub ViewStateChanged(ByVal args As ListChangedEventArgs)
		RaiseEvent ListChanged(Me, args)
	End Sub 'CDataRowView.ViewStateChanged

#End Region 'Protected Methods

#Region " Classes "
	Private Class RowComparer
		Implements IComparer

		Public Sub New(ByVal col As DataColumn, ByVal dir As ListSortDirection)
			m_dc = col
			m_dir = dir
		End Sub 'RowComparer.Constructor

		Public Function Compare(ByVal left As Object, ByVal right As Object) As Integer Implements System.Collections.IComparer.Compare
			Dim dl As DataRow
			Dim dr As DataRow
			Dim result As Integer

			' Both items must be DataRows; anything else throws ArgumentException and makes the
			' sort fail.
			If TypeOf left Is DataRow = False Then Throw New ArgumentException
			If TypeOf right Is DataRow = False Then Throw New ArgumentException

			dl = CType(left, DataRow)
			dr = CType(right, DataRow)

			' Null cells sort before any value and equal each other. Example on values 3, null, 1:
			' ascending gives null, 1, 3; descending negates every result and gives 3, 1, null.
			' Non-null cells are compared through IComparable, so the column type must implement
			' it.
			If dl.IsNull(m_dc) = False AndAlso dr.IsNull(m_dc) = False Then
				result = CType(dl(m_dc), IComparable).CompareTo(dr(m_dc))
			ElseIf dl.IsNull(m_dc) AndAlso dr.IsNull(m_dc) Then
				result = 0
			ElseIf dl.IsNull(m_dc) Then
				result = -1
			Else
				result = 1
			End If

			If m_dir = ListSortDirection.Descending Then
				result = -result
			End If

			Return result
		End Function 'RowComparer.Compare

		Private m_dc As DataColumn
		Private m_dir As ListSortDirection
	End Class
#End Region 'Classes

#Region " Members "
	''' <summary>
	''' Protected so derived classes can fill or replace the rows they expose.
	''' </summary>
	Protected m_rows As ArrayList
	Private m_table As DataTable
	''' <summary>
	''' Sort state is set only by ApplySort; RemoveSort leaves it as is.
	''' </summary>
	Private m_sorted As Boolean = False
	Private m_sortProperty As PropertyDescriptor
	Private m_sortOrder As ListSortDirection = ListSortDirection.Ascending

#End Region 'Members

End Class 'CDataRowView
