' Shows a checked list of the distinct monster types in a bound database and keeps it in step with
' the database's monster-card type filter. Bind builds a type-sorted DataView and fills the list
' from it. It copies the filter's state into the checks and then hooks ItemCheck, so later user
' checks rewrite the filter as empty, all, or an explicit set. OnTableViewChanged rebuilds the
' list on every view change while preserving checks. m_ready gates OnItemCheck so that bulk
' changes made in code do not write back to the filter item by item.
Option Explicit On
Option Strict On

Imports ZalreNo.Application.Databases.Yugioh
Imports ZalreNo.Application.Controls

Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Public Class CAdvTypes
   Inherits TransparentUserControl
   Implements IDataBound

#Region " Construction "

   Public Sub New()
      MyBase.New()

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call

   End Sub

#End Region

#Region " IDataBound "

   Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind
      m_dbs = dbs
      m_dvMonsterCard = New DataView(dbs.Tables.MonsterCard)
      ' Sorting by type puts equal types next to each other, which OnTableViewChanged relies on to
      ' add each type once.
      m_dvMonsterCard.Sort = COLUMN_TYPE

      OnTableViewChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))

      ' The ItemCheck handler is attached only after the checks match the filter, so this step
      ' cannot write back to it.
      MatchDatabaseState()
      m_bound = True

      AddHandler m_listView.ItemCheck, AddressOf OnItemCheck
   End Sub

   ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
      Get
         Return True
      End Get
   End Property

   Public Sub Unbind() Implements IDataBound.Unbind
      ' The handler is detached first so clearing the items cannot touch the filter while the
      ' database is released.
      RemoveHandler m_listView.ItemCheck, AddressOf OnItemCheck
      m_bound = False
      m_listView.Items.Clear()
      m_dvMonsterCard = Nothing
      m_dbs = Nothing
   End Sub
#End Region

#Region " Methods "

   Public Sub ClearAll()
      ' m_ready is saved and cleared so OnItemCheck ignores the unchecking below; the filter is
      ' cleared once directly instead.
      Dim ready As Boolean = m_ready : m_ready = False

      ' Clear the list of checked items.
      '
      Dim lvi As ListViewItem
      For Each lvi In m_listView.Items
         lvi.Checked = False
      Next

      ' When unbound, only the checks change.
      If m_bound Then
         m_dbs.Filters.MonsterCards.Types.ClearAll()
      End If

      m_ready = ready
   End Sub

   Public Sub SelectAll()
      Dim ready As Boolean = m_ready : m_ready = False

      ' Ensure that every item is checked.
      '
      Dim lvi As ListViewItem
      For Each lvi In m_listView.Items
         lvi.Checked = True
      Next

      If m_bound Then
         m_dbs.Filters.MonsterCards.Types.SelectAll()
      End If

      m_ready = ready
   End Sub
#End Region

#Region " Events "

   Private Sub OnItemCheck(ByVal sender As Object, ByVal args As ItemCheckEventArgs)
      ' ItemCheck fires before the check changes, so CheckedItems still holds the old state and
      ' args.NewValue is the pending one.
      If Not m_ready Then
         Exit Sub
      End If

      ' Check if the last item was unchecked.
      '
      If args.NewValue = CheckState.Unchecked _
      AndAlso m_listView.CheckedItems.Count = 1 Then
         ' If so, set the database's type list to an empty set.
         '
         m_dbs.Filters.MonsterCards.Types.ClearAll()
         Exit Sub
      End If

      ' Make sure that we are not checking or unchecking the last item and enabling show all.
      '
      If args.NewValue = CheckState.Checked _
      AndAlso m_listView.CheckedItems.Count + 1 = m_listView.Items.Count Then
         m_dbs.Filters.MonsterCards.Types.SelectAll()
         Exit Sub
      End If

      ' Enumerate the checked items and set the database's type list to that
      ' of the checked strings.
      '
      Dim count As Integer = m_listView.CheckedItems.Count
      ' The count is adjusted for the pending change; with 3 checked and one being unchecked, the
      ' array holds 2.
      If args.NewValue = CheckState.Checked Then
         count += 1
      Else
         count -= 1
      End If

      Dim aryTypes(count - 1) As String
      Dim i As Integer = 0

      Dim lvi As ListViewItem
      For Each lvi In m_listView.Items
         ' The changing item is included by its new value; every other item is included by its
         ' current check.
         If lvi.Index <> args.Index Then
            If lvi.Checked Then
               aryTypes(i) = lvi.Text
               i += 1
            End If
         Else
            If args.NewValue = CheckState.Checked Then
               aryTypes(i) = lvi.Text
               i += 1
            End If
         End If
      Next lvi

      m_dbs.Filters.MonsterCards.Types.SetRange(aryTypes)
   End Sub

   Private Sub OnListEnabledChanged(ByVal sender As Object, ByVal args As EventArgs) Handles m_listView.EnabledChanged
      Dim clrBack As Color = SystemColors.Window
      Dim clrFore As Color = SystemColors.ControlText
      If Not m_listView.Enabled Then
         clrBack = SystemColors.Control
         clrFore = SystemColors.GrayText
      End If

      Dim i As Integer
      Dim lvi As ListViewItem
      For i = 0 To m_listView.Items.Count - 1
         lvi = m_listView.Items(i)
         lvi.BackColor = clrBack
         lvi.ForeColor = clrFore
      Next i
   End Sub

   Private Sub OnListVisibleChanged(ByVal sender As Object, ByVal args As EventArgs) Handles m_listView.VisibleChanged
      If m_listView.Visible Then
         ' m_ready is only set true here, so user checks have no effect on the filter until the
         ' list has first been shown.
         m_ready = True
      End If
   End Sub

   Private Sub OnTableViewChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs) Handles m_dvMonsterCard.ListChanged
      ' Prepare an array list and data column for a quick conversion.
      '
      Dim alCurrent As New ArrayList
      Dim colType As DataColumn = m_dvMonsterCard.Table.Columns.Item(COLUMN_TYPE)

      Dim lvi As ListViewItem
      For Each lvi In m_listView.CheckedItems
         alCurrent.Add(lvi.Text)
      Next lvi
      ' If every item was checked, including an empty list where 0 equals 0, all rebuilt items are
      ' checked, so newly added types start checked.
      Dim wasAllChecked As Boolean = alCurrent.Count = m_listView.Items.Count

      m_listView.BeginUpdate()
      m_listView.Items.Clear()

      Try
         Dim value As String = String.Empty
         Dim drv As DataRowView
         For Each drv In m_dvMonsterCard
            Dim dr As DataRow = drv.Row

            ' The case-insensitive comparison with the previous distinct type skips adjacent
            ' duplicates from the sorted view.
            If String.Compare(CType(dr(colType), String), value, True) <> 0 Then
               value = CType(dr(colType), String)

               lvi = New ListViewItem(value)
               ' Earlier checks are restored by type text, because the items are recreated.
               If wasAllChecked OrElse alCurrent.Contains(value) Then
                  lvi.Checked = True
               End If
               m_listView.Items.Add(lvi)
            End If
         Next drv

         ' Resize the one column to fit its contents.
         '
         Dim gr As Graphics = m_listView.CreateGraphics()
         ' The column width is at least 10 plus the 25-pixel margin added below.
         Dim iMax As Integer = 10
         For Each lvi In m_listView.Items
            Dim sz As SizeF = gr.MeasureString(lvi.Text, m_listView.Font, 9999, StringFormat.GenericDefault)
            Dim iWidth As Integer = CInt(sz.Width)

            If iWidth > iMax Then
               iMax = iWidth
            End If
         Next lvi
         m_typeHeader.Width = iMax + 25
         gr.Dispose()
      Finally
         ' EndUpdate runs in Finally so the list is never left frozen if filling or measuring
         ' fails.
         m_listView.EndUpdate()
      End Try
   End Sub

#End Region

#Region " Utilities "

   Private Sub MatchDatabaseState()
      Dim bAllSelected As Boolean = False
      ' An empty type set means either everything or nothing, and AllSelected tells which.
      If m_dbs.Filters.MonsterCards.Types.Count = 0 Then
         If m_dbs.Filters.MonsterCards.Types.AllSelected Then
            bAllSelected = True
         End If

         ' All selected or none set.
         '
         Dim lvi As ListViewItem
         For Each lvi In m_listView.Items
            lvi.Checked = bAllSelected
         Next
      Else
         ' At least one type and checks the state of each item.
         '
         Dim lvi As ListViewItem
         For Each lvi In m_listView.Items
            ' Otherwise an item is checked only if its text is in the filter's type set.
            lvi.Checked = m_dbs.Filters.MonsterCards.Types.Contains(lvi.Text)
         Next
      End If
   End Sub

#End Region

#Region " Properties "

   Private WithEvents m_dvMonsterCard As DataView
   Private m_dbs As CDatabase
   Private m_bound As Boolean = False

   Private Const COLUMN_TYPE As String = "type"

   ''' <summary>
   ''' False while items are being changed in code, or before the list is first shown, so
   ''' OnItemCheck leaves the filter alone.
   ''' </summary>
   Private m_ready As Boolean = False
#End Region

End Class
