' A user control that lists every card printed in one selected series, greying out cards that the
' print view does not currently include. Bind caches columns and relations from the database and
' hooks UpdateView to the print view's ListChanged event. SelectSeries stores the series id and
' triggers the same rebuild. UpdateView reads the series row, follows each print row to its card
' row, builds grey disabled items sized to the measured text, lets EnableViewableItems re-enable
' matching ones, then sorts and stripes them. Bind must run before SelectSeries has any effect,
' and Unbind drops the handler and cached state.
Imports System.ComponentModel
Imports System.Drawing

Imports ZalreNo.Application

Imports ZalreNo.Application.Controls
Imports ZalreNo.Application.Databases
Imports ZalreNo.Application.Databases.Yugioh
Imports ZalreNo.Application.Controls.PlainText
Imports ZalreNo.Application.DatafileSystem.Yugioh

Imports ZalreNo.Application.Databases.Yugioh.CDataHelp

Imports System.Windows.Forms

''
'' CSetWorkspace -  Shows the cards of a series.
''
Partial Public Class CSetWorkspace
    Inherits TransparentUserControl
    Implements IDataBound

    '' Columns!
    Private Const COLUMN_CARDID As String = "cardid"
    Private Const COLUMN_CODE As String = "code"
    Private Const COLUMN_DESCRIPTION As String = "description"
    Private Const COLUMN_FULLNUMBER As String = "fullnumber"
    Private Const COLUMN_NAME As String = "name"
    Private Const COLUMN_PRINT As String = "print"

    '' Relations!
    Private Const RELATION_PRINTTOCARD As String = "print_to_card"
    Private Const RELATION_PRINTTOSERIES As String = "print_to_series"  '' Still usable.

    Public Event CardSelected As CardSelectedEventHandler
    Public Event QuickPrint As QuickPrintEventHandler


    ''' <summary>
    ''' Orders list items by their Text, which is the first column (the full print number), ignoring
    ''' case. Ordering is by string, not by number, and descending simply negates the result.
    ''' </summary>
    Private Class ListViewItemComparer
        Implements IComparer

        ''
        '' ctor
        '' Arg dir - Sort direction
        ''
        Public Sub New(Optional ByVal dir As ListSortDirection = ListSortDirection.Ascending)
            m_sort = dir

        End Sub

        ''
        '' Compare
        '' Overrides IComparer::Compare.
        ''
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim ilv1 As ListViewItem = CType(x, ListViewItem)
            Dim ilv2 As ListViewItem = CType(y, ListViewItem)

            Dim comp As Integer = String.Compare(ilv1.Text, ilv2.Text, True)
            If m_sort = ListSortDirection.Descending Then
                Return -comp
            Else
                Return comp
            End If

        End Function


        Private m_sort As ListSortDirection


    End Class

    ''' <summary>
    ''' Orders list items by their Tag, which holds the card id. EnableViewableItems uses this
    ''' ascending order to walk the items alongside the print view.
    ''' </summary>
    Private Class ListViewTagComparer
        Implements IComparer

        ''
        '' ctor
        '' Arg dir - Sort direction
        ''
        Public Sub New(Optional ByVal dir As ListSortDirection = ListSortDirection.Ascending)
            m_sort = dir

        End Sub

        ''
        '' Compare
        '' Overrides IComparer::Compare.
        ''
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim ilv1 As ListViewItem = CType(x, ListViewItem)
            Dim ilv2 As ListViewItem = CType(y, ListViewItem)

            ' GenericComparer decides how two Tags compare; the merge in EnableViewableItems
            ' expects this order to agree with Guid.CompareTo on the same ids.
            Dim comp As Integer = GenericComparer.Compare(ilv1.Tag, ilv2.Tag)
            If m_sort = ListSortDirection.Descending Then
                Return -comp
            Else
                Return comp
            End If

        End Function

        Private m_sort As ListSortDirection

    End Class


    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub 'New


    ''' <summary>
    ''' Set by Bind and cleared by Unbind; a second Bind throws, and SelectSeries and Unbind do
    ''' nothing while it is False.
    ''' </summary>
    Private m_bound As Boolean = False

    Private m_dbs As CDatabase
    ''' <summary>
    ''' Guid.Empty means no series is selected, and UpdateView then blanks the control.
    ''' </summary>
    Private m_selSeries As Guid = Guid.Empty

    '' Useful pieces we need to keep around.
    Private m_drPrintToSeries As DataRelation
    Private m_drPrintToCard As DataRelation

    Private m_dcCardID As DataColumn
    Private m_dcCode As DataColumn
    Private m_dcName As DataColumn
    Private m_dcDescription As DataColumn
    Private m_dcFullNumber As DataColumn
    Private m_dcPrint As DataColumn


    Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind
        If m_bound Then
            ' Refusing a second Bind keeps a second ListChanged handler from being attached to the
            ' print view.
            Throw New Exception("Already bound")

        End If

        m_dbs = dbs
        m_dcCardID = m_dbs.Tables.Print.Columns(COLUMN_CARDID)
        m_dcCode = m_dbs.Tables.Series.Columns(COLUMN_CODE)
        m_dcDescription = m_dbs.Tables.Series.Columns(COLUMN_DESCRIPTION)
        m_dcFullNumber = m_dbs.Tables.Print.Columns(COLUMN_FULLNUMBER)
        m_dcName = m_dbs.Tables.Card.Columns(COLUMN_NAME)
        m_dcPrint = m_dbs.Tables.Print.Columns(COLUMN_PRINT)

        '' Need relation to jump series to card through all the prints.
        m_drPrintToCard = m_dbs.Tables.Card.ChildRelations(RELATION_PRINTTOCARD)
        '' Series into Prints is a persistent relation.
        m_drPrintToSeries = m_dbs.Tables.Series.ChildRelations(RELATION_PRINTTOSERIES)

        m_bound = True

        ' From here on, any change to the print view rebuilds the whole list, even a change
        ' unrelated to the selected series.
        AddHandler m_dbs.ApplicationViews.Print.ListChanged, AddressOf UpdateView

    End Sub 'Bind

    Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
        Get
            Return True
        End Get
    End Property

    Public Sub Unbind() Implements IDataBound.Unbind
        If Not m_bound Then
            Return

        End If

        ' The handler is removed while m_dbs still points at the database, since that reference is
        ' cleared just below.
        RemoveHandler m_dbs.ApplicationViews.Print.ListChanged, AddressOf UpdateView

        m_drPrintToSeries = Nothing
        m_drPrintToCard = Nothing
        m_dcPrint = Nothing
        m_dcName = Nothing
        m_dcFullNumber = Nothing
        m_dcDescription = Nothing
        m_dcCode = Nothing
        m_dcCardID = Nothing
        m_dbs = Nothing

        m_bound = False

    End Sub


    Private Sub OnQuickPrint(ByVal sender As Object, ByVal args As EventArgs) Handles m_printBox.Click
        ' Raised even when nothing is selected, in which case the id passed is Guid.Empty.
        RaiseEvent QuickPrint(m_selSeries)

    End Sub

    ''
    '' SelectSeries
    '' Selects a new series and updates our view.
    ''
    Public Sub SelectSeries(ByVal seriesid As Guid)
        ' The same-id check comes first, so while unbound a new id is discarded rather than
        ' stored, and later selecting it again will rebuild.
        If m_selSeries.CompareTo(seriesid) = 0 Then
            Return '' No change.

        End If

        If Not m_bound Then
            Return

        End If

        m_selSeries = seriesid

        ' A Reset change event is faked so that selection changes and data changes share one
        ' rebuild path.
        UpdateView(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))

    End Sub 'SelectSeries

    Private Sub ItemSelected(ByVal sender As Object, ByVal args As EventArgs) Handles m_cardList.ItemActivate
        If m_cardList.SelectedItems.Count = 0 Then
            Return

        End If

        ' Only the first selected item is reported, and an item without a card id Tag raises
        ' nothing.
        If IsNothing(m_cardList.SelectedItems.Item(0).Tag) Then
            Return

        End If

        RaiseEvent CardSelected(CType(m_cardList.SelectedItems.Item(0).Tag, Guid))

    End Sub

    ''
    '' ClearAll
    '' Sets us to blank.  Because we entered a dirty state.
    ''
    Private Sub ClearAll()

        ' The list is hidden rather than emptied, so old items stay in it until the next rebuild
        ' clears them.
        m_name.Text = ""
        m_stats.Text = ""
        m_cardList.Visible = False

    End Sub

    ''' <summary>
    ''' Merges two lists sorted by card id in one pass, enabling each item whose card id appears in
    ''' the print view. Example: items A, C, D against view rows A, B, D: A matches and both
    ''' advance; C is after B so the view advances; C is before D so the items advance; D matches. A
    ''' and D are enabled, C stays grey.
    ''' </summary>
    Private Sub EnableViewableItems(ByVal rgItems As ArrayList)

        Dim idx1 As Integer = 0
        Dim idx2 As Integer = 0

        '' Both way sorted by cardid.
        rgItems.Sort(New ListViewTagComparer(ListSortDirection.Ascending))

        Dim cItems As Integer = rgItems.Count
        Dim cPrints As Integer = m_dbs.ApplicationViews.Print.Count

        While (idx1 < cItems) AndAlso (idx2 < cPrints)
            Dim lvi As ZalreNo.Application.Controls.ListViewItemEx = CType(rgItems.Item(idx1), ZalreNo.Application.Controls.ListViewItemEx)
            Dim dr As DataRow = CType(m_dbs.ApplicationViews.Print(idx2), DataRow)
            Dim cardid As Object = dr(m_dcCardID)

            ' A negative result means this item's card is not in the view at this point, so only
            ' the item index moves on; a positive result moves only the view index.
            Dim comp As Integer = CType(lvi.Tag, Guid).CompareTo(cardid)
            If comp < 0 Then
                idx1 = idx1 + 1

            ElseIf comp = 0 Then
                lvi.ForeColor = SystemColors.ControlText
                lvi.Enabled = True

                idx1 = idx1 + 1
                idx2 = idx2 + 1

            Else
                idx2 = idx2 + 1

            End If
        End While

    End Sub

    Private Sub UpdateView(ByVal sender As Object, ByVal args As ListChangedEventArgs)

        If m_selSeries.CompareTo(Guid.Empty) = 0 Then
            ClearAll()
            Return

        End If

        '' Following the pointer, get children.
        Dim selector As String = "seriesid = '" + m_selSeries.ToString("D") + "'"

        '' It is only possible that we have a not.  (Same deal.)
        Dim drsSeries() As DataRow = m_dbs.Tables.Series.Select(selector)
        ' No series row has this id, so the control is blanked instead of showing stale data.
        If drsSeries.Length = 0 Then
            ClearAll()
            Return
        End If

        ' Only the first matching row is used.
        Dim drSeries As DataRow = drsSeries(0)

        '' We have a card! Get all the prints.
        Dim drsPrint() As DataRow = drSeries.GetChildRows(m_drPrintToSeries)

        '' Ready to get info.
        '' Note we don't show the -name- of the series, as that is "Series 1" or something similarly

        '' vague.
        m_name.Text = CStr(drSeries(m_dcDescription))
        m_stats.Text = CStr(drSeries(m_dcCode))

        ' Picks singular or plural: code "ABC" with 3 prints gives "ABC / 3 cards", 1 print gives
        ' "ABC / 1 card", and 0 prints gives "ABC / 0 cards".
        If drsPrint.Length <> 1 Then
            m_stats.Text = m_stats.Text + " / " + CStr(drsPrint.Length) + " cards"

        Else
            m_stats.Text = m_stats.Text + " / 1 card"

        End If


        ' Each width starts at 0 and ends as the widest measured text in its column across all
        ' prints.
        Dim numberWidth As Integer
        Dim textWidth As Integer
        Dim nameWidth As Integer
        Dim statsWidth As Integer
        Dim printWidth As Integer

        ' Repainting is suspended here and resumed by EndUpdate in the Finally block, so an
        ' exception cannot leave the list frozen.
        m_cardList.BeginUpdate()
        m_cardList.Items.Clear()
        ' This Graphics is used only to measure text and is disposed in the Finally block.
        Dim g As Graphics = m_cardList.CreateGraphics()

        Try
            '' Get each card in(.)
            Dim lviPrints As New ArrayList(drsPrint.Length)
            Dim drPrint As DataRow
            For Each drPrint In drsPrint

                ' Name and stat line come from the parent card row, while number and print text
                ' come from the print row itself.
                Dim drParent As DataRow = drPrint.GetParentRow(m_drPrintToCard)

                '' This is a little stilted.
                '' We want card number first - so first column is card number.
                '' And the list *must* be displayed in card number order.
                Dim num As String = CStr(drPrint(m_dcFullNumber))
                Dim name As String = CStr(drParent(m_dcName))
                Dim stats As String = CCardStats.GetMiniStatLine(drParent)
                Dim pr As String = CStr(drPrint(m_dcPrint))

                '' Bleh, we're doign compare.
                Dim len As SizeF = g.MeasureString(num, m_cardList.Font)
                textWidth = CInt(len.Width)
                numberWidth = Math.Max(numberWidth, textWidth)

                len = g.MeasureString(name, m_cardList.Font)
                textWidth = CInt(len.Width)
                nameWidth = Math.Max(nameWidth, textWidth)

                len = g.MeasureString(stats, m_cardList.Font)
                textWidth = CInt(len.Width)
                statsWidth = Math.Max(statsWidth, textWidth)

                len = g.MeasureString(pr, m_cardList.Font)
                textWidth = CInt(len.Width)
                printWidth = Math.Max(printWidth, textWidth)

                '' Greyed out until we check to see if it is enabled.
                Dim rgs(3) As String
                rgs(0) = num
                rgs(1) = name
                rgs(2) = stats
                rgs(3) = pr
                ' Every item starts grey and disabled; only a card id match in EnableViewableItems
                ' turns it on.
                Dim item As New ListViewItemEx(rgs)
                item.ForeColor = SystemColors.GrayText
                item.Enabled = False
                ' The card id in Tag drives both the merge and the CardSelected event.
                item.Tag = drPrint(m_dcCardID)

                '' Put it in array.
                lviPrints.Add(item)

            Next

            '' Enable them if needed.
            EnableViewableItems(lviPrints)
            '' And now, we know how long to make our columns.
            '' Add 10 to the length for margins.
            '' That's right.
            m_listColCode.Width = numberWidth + 10
            m_listColName.Width = nameWidth + 10
            m_listColStats.Width = statsWidth + 10
            m_listColPrint.Width = printWidth + 10

            ' This sort runs after the merge, because the merge needs card id order while display
            ' uses print number order.
            lviPrints.Sort(New ListViewItemComparer(ListSortDirection.Ascending))

            '' Add alternating whiteness.
            Dim idx As Integer
            For idx = 0 To lviPrints.Count - 1
                ' Odd positions are shaded after sorting, so the stripes follow the displayed
                ' order.
                If (idx Mod 2) = 1 Then
                    CType(lviPrints.Item(idx), ListViewItem).BackColor = SystemColors.ControlLight

                End If
            Next

            '' Once again, add our new range.
            m_cardList.Items.AddRange(CType(lviPrints.ToArray(GetType(ListViewItem)), ListViewItem()))

        Finally

            g.Dispose()
            m_cardList.EndUpdate()
            ' The list is shown even if the rebuild failed, undoing the hide done by ClearAll.
            m_cardList.Visible = True

        End Try

    End Sub

    ''' <summary>
    ''' Handlers receive only the id, the card for CardSelected and the series for QuickPrint.
    ''' </summary>
    Public Delegate Sub CardSelectedEventHandler(ByVal cardid As Guid)
    Public Delegate Sub QuickPrintEventHandler(ByVal seriesid As Guid)

End Class
