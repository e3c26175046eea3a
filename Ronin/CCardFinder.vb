Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports ZalreNo.Application.Databases.Yugioh

''' <summary>
''' Tool window listing every printing of one card, grouped by series. Nothing is shown until Bind
''' has supplied a database.
''' </summary>
Public Class CCardFinder
	Inherits System.Windows.Forms.Form
	Implements IDataBound

#Region " Data objects "
	Private Const COLUMN_CARDID As String = "cardid"
	Private Const COLUMN_NAME As String = "name"
	Private Const COLUMN_FULLNUMBER As String = "fullNumber"
	Private Const COLUMN_PRINT As String = "print"
	Private Const COLUMN_DESC As String = "description"
	Private Const COLUMN_SERIESID As String = "seriesid"
	Private Const RELATION_PRINT_TO_SERIES As String = "print_to_series"
#End Region

#Region " Const "
	Private Const NO_SELECTION As String = "<no selection>"
#End Region

#Region " Member variables "
	' Local variables
	Private m_bound As Boolean = False
	Private m_dbs As CDatabase
	Private m_dcCardId As DataColumn
	Private m_dcName As DataColumn
	Private m_dcFullNumber As DataColumn
	Private m_dcPrint As DataColumn
	Private m_dcDesc As DataColumn
	Private m_dcSeriesId As DataColumn
	Private m_drPrintToSeries As DataRelation
	Private m_sync As Boolean
	Private m_cardid As Guid
#End Region

#Region " Constructor / Destructor "
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub
#End Region

#Region " IDataBound "
	Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind
		' Save off the database
		m_dbs = dbs

		m_dcCardId = m_dbs.Tables.Card.Columns(COLUMN_CARDID)
		m_dcName = m_dbs.Tables.Card.Columns(COLUMN_NAME)
		m_dcFullNumber = m_dbs.Tables.Print.Columns(COLUMN_FULLNUMBER)
		m_dcPrint = m_dbs.Tables.Print.Columns(COLUMN_PRINT)
		m_dcDesc = m_dbs.Tables.Series.Columns(COLUMN_DESC)
		m_dcSeriesId = m_dbs.Tables.Series.Columns(COLUMN_SERIESID)

		m_drPrintToSeries = m_dbs.Tables.Print.ParentRelations(RELATION_PRINT_TO_SERIES)

		' Do autoCompletion work
		Dim dv As New DataView(m_dbs.Tables.Card)
		Dim ac As New ZalreNo.Application.Controls.AutoComplete(m_writeIn, dv, AddressOf CardRowToString)
		ac.AutoSuggest = True
		ac.AutoAppend = True
		ac.UseTab = True

		' Done
		m_bound = True
	End Sub

	Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
		Get
			' Once bound, this window stays bound for the life of the program.
			Return False
		End Get
	End Property

	Public Sub Unbind() Implements IDataBound.Unbind

	End Sub
#End Region


#Region " Form events "
	Private Sub OnCloseForm(ByVal sender As Object, _
							ByVal args As EventArgs) _
	Handles m_close.Click
		' Save position data
		CGlobals.Options.CardFinder.SavePosition(Handle)

		' Hide the form
		Hide()
	End Sub

	Private Sub OnClosingForm(ByVal sender As Object, _
							  ByVal args As System.ComponentModel.CancelEventArgs) _
	Handles Me.Closing
		' Save position data
		CGlobals.Options.CardFinder.SavePosition(Handle)

		' Hide the form
		Hide()
		' Cancelling the close keeps the form and its bindings alive, so the same instance can be
		' shown again later. The window is only ever hidden, never disposed from here.
		args.Cancel = True
	End Sub

	Private Sub OnFormLoad(ByVal sender As Object, _
						   ByVal args As EventArgs) _
	Handles Me.Load
		' Set some options
		Icon = CWindowIcons.Window
		TopMost = CGlobals.Options.CardFinder.AlwaysOnTop
		m_optionsTopMost.Checked = TopMost
		m_sync = CGlobals.Options.CardFinder.SynchronizeView
		m_optionsSync.Checked = m_sync

		' If we have positioning, then load that data
		If CGlobals.Options.CardFinder.HasPositioning = True Then
			' Manual start position stops the designer's CenterScreen setting from overriding the
			' restored position.
			StartPosition = FormStartPosition.Manual
			CGlobals.Options.CardFinder.LoadPositionAndShow(Handle)
		End If
	End Sub

	Private Sub OnFormVisibleChanged(ByVal sender As Object, _
									 ByVal args As EventArgs) _
	Handles Me.VisibleChanged
		' Contents are rebuilt every time the window becomes visible, so reopening it always shows
		' the current card.
		If Visible = True Then
			' Mono drops the above state of a hidden window, so it is set again
			If TopMost = True Then
				TopMost = False
				TopMost = True
			End If

			' Set the card
			RefreshContents()
		End If
	End Sub
#End Region

#Region " Options events "
	Private Sub OnOptionsSynchronize(ByVal sender As Object, _
									 ByVal args As EventArgs) _
	Handles m_optionsSync.Click
		' Toggle boolean and set
		m_sync = Not m_sync
		m_optionsSync.Checked = m_sync

		' Set the variable for the entire app
		CGlobals.Options.CardFinder.SynchronizeView = m_sync
	End Sub

	Private Sub OnOptionsTopMost(ByVal sender As Object, _
								 ByVal args As EventArgs) _
	Handles m_optionsTopMost.Click
		' Toggle boolean and set
		TopMost = Not TopMost
		m_optionsTopMost.Checked = TopMost

		' Set the variable for the entire app
		CGlobals.Options.CardFinder.AlwaysOnTop = TopMost
	End Sub
#End Region


#Region " Drawing events "
	Private Sub OnPaintBackgroundPanel(ByVal sender As Object, _
									   ByVal args As PaintEventArgs) _
	Handles m_background.Paint
		' Save old value and set smoothing mode
		Dim Old As SmoothingMode = args.Graphics.SmoothingMode
		args.Graphics.SmoothingMode = SmoothingMode.HighQuality

		' Draw line
		args.Graphics.DrawLine(SystemPens.ControlDark, 8, 38, Width - 18, 38)

		' Restore old value
		args.Graphics.SmoothingMode = Old
	End Sub
#End Region

#Region " Controls "
	Private Sub OnWriteInChanged(ByVal sender As Object, _
								 ByVal args As EventArgs) _
	Handles m_writeIn.SelectionChanged
		Try
			' Quotes are doubled so a name containing an apostrophe stays one string literal in
			' the Select filter, e.g. O'Neil becomes 'O''Neil'.
			Dim rows() As DataRow = m_dbs.Tables.Card.Select("name = '" + m_writeIn.Text.Replace("'", "''") + "'")
			If rows.Length > 0 Then
				' Save off the cardid
				m_cardid = CType(rows(0)(m_dcCardId), Guid)

				' Refresh
				RefreshContents(rows(0))
			End If
		Catch
		End Try
	End Sub

	Public Sub Synchronize(ByVal cardid As Guid)
		' Synchronize view
		If m_sync = False Then Return

		' Save off the card object
		m_cardid = cardid

		' Refresh
		RefreshContents()
	End Sub

	Private Function CardRowToString(ByVal obj As Object) As String
		Try
			' A name that cannot be cast to a string, such as a DBNull, shows as empty in the
			' suggestion list instead of throwing.
			Return CStr(CType(obj, DataRowView).Row(m_dcName))
		Catch
			Return String.Empty
		End Try
	End Function

	Private Sub RefreshContents(Optional ByVal cardRow As DataRow = Nothing)
		' An empty Guid means no card has been chosen yet. Before Bind the tables are not
		' available, so both cases show the placeholder instead.
		If m_bound = False OrElse m_cardid.CompareTo(System.Guid.Empty) = 0 Then
			m_treeView.Nodes.Clear()
			m_name.Text = NO_SELECTION
			Refresh()
			Return
		End If

		' Create data
		If IsNothing(cardRow) Then
			Dim rows() As DataRow = m_dbs.Tables.Card.Select("cardid = '" + m_cardid.ToString("D") + "'")
			cardRow = rows(0)
		End If
		Dim printRows() As DataRow = m_dbs.Tables.Print.Select("cardid = '" + m_cardid.ToString("D") + "'")

		' Show stuff
		If printRows.Length > 0 Then
			RefreshTreeView(printRows)
		Else
			m_treeView.Nodes.Clear()
		End If
		m_name.Text = CStr(cardRow(m_dcName))
		m_writeIn.Text = m_name.Text
		' Selecting all the text lets the next keystroke replace the name rather than append to
		' it.
		m_writeIn.SelectAll()
	End Sub

	Private Sub RefreshTreeView(ByRef printRows() As DataRow)
		' Create listdictionary object
		Dim sequence As New ListDictionary

		Dim seriesId As Guid
		Dim seriesNode As TreeNode
		For Each prow As DataRow In printRows
			' Grab the series because that contains the name for the treenode
			Dim srow As DataRow = prow.GetParentRow(m_drPrintToSeries)
			seriesId = CType(srow(m_dcSeriesId), Guid)

			' Verify a treenode is created
			If sequence.Contains(seriesId) = False Then
				seriesNode = New TreeNode(CStr(srow(m_dcDesc)))

				sequence.Add(seriesId, seriesNode)
			Else
				seriesNode = CType(sequence(seriesId), TreeNode)
			End If

			' Add the print info to the tree
			seriesNode.Nodes.Add(CStr(prow(m_dcFullNumber)) + " [" + CStr(prow(m_dcPrint)) + "]")
		Next

		' Reset TreeView
		m_treeView.ReadOnly = False
		m_treeView.Nodes.Clear()

		' Add nodes in sequence order
		For Each node As TreeNode In sequence.Values
			m_treeView.Nodes.Add(node)
			m_treeView.MakeNodeBold(node)
		Next

		m_treeView.ExpandAll()
		If sequence.Count > 0 Then
			m_treeView.Nodes(0).EnsureVisible()
		End If
		' Restores the read-only state that was lifted just before the tree was rebuilt. Any new
		' exit added between the two would leave the tree editable.
		m_treeView.ReadOnly = True
	End Sub
#End Region

End Class
