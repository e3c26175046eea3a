Option Strict On
Option Explicit On

Imports ZalreNo.Application.Databases.Yugioh

Partial Public Class CRestrictionList : Inherits Form : Implements IDataBound

  '
  ' constructor(s)
  '
  Public Sub New()

    '
    ' required for windows form designer support
    '
    MyBase.New()
    InitializeComponent()

  End Sub

  '
  ' member(s)
  '
  Private Const COLUMN_EFFECTIVE As String = "effective"
  ''' <summary>
  ''' Also the sort key in OnDateSelected, so tabs appear in format order.
  ''' </summary>
  Private Const COLUMN_FORMAT As String = "format"
  Private Const COLUMN_RESLISTID As String = "reslistid"

  Private m_bound As Boolean = False
  Private m_dbs As CDatabase
  Private m_dtCard As DataTable
  Private m_dtResList As DataTable
  Private m_dtResCards As DataTable

  ''' <summary>
  ''' The ComboBox shows ToString, so each entry reads as its formatted date while keeping the
  ''' Date value.
  ''' </summary>
  Private Class DropDownItem

    '
    ' constructors
    '
    Public Sub New(ByVal dt As Date)
      m_date = dt
      ' Full month name, day without a leading zero and four-digit year, in the current culture.
      m_text = "List effective " & _
        m_date.ToString("MMMM d, yyyy")
    End Sub

    '
    ' member(s)
    '
    Private m_text As String
    Private m_date As Date

    '
    ' properties
    '
    Public ReadOnly Property ListDate() As Date
      Get
        Return m_date
      End Get
    End Property

    '
    ' overridden methods
    '
    Public Overrides Function ToString() As String
      Return m_text
    End Function

  End Class

  '
  ' implemented interface
  '
  Public Sub Bind(ByVal dbs As CDatabase) Implements IDataBound.Bind

    m_dbs = dbs
    m_dtCard = m_dbs.Tables.Card
    m_dtResList = m_dbs.Tables.RestrictionList
    m_dtResCards = m_dbs.Tables.RestrictionListCards
    m_bound = True

    '
    ' initialize the binding
    '
    LoadComboBox()

  End Sub

  Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
    Get
      Return True
    End Get
  End Property

  Public Sub Unbind() Implements IDataBound.Unbind

    ' Clearing the flag before LoadComboBox makes it empty and disable the drop-down instead of
    ' reloading it, while the tables are still set.
    m_bound = False

    '
    ' finalize the binding
    '
    LoadComboBox()
    m_tabs.TabPages.Clear()

    '
    ' release state
    '
    m_dtResCards = Nothing
    m_dtResList = Nothing
    m_dtCard = Nothing
    m_dbs = Nothing

  End Sub

  '
  ' event processing
  '
  Private Sub OnCloseForm( _
   ByVal [sender] As Object, _
   ByVal args As EventArgs _
  ) Handles m_close.Click

    '
    ' close the form
    '
    Me.Close()

  End Sub

  Private Sub OnClosingForm( _
   ByVal [sender] As Object, _
   ByVal args As System.ComponentModel.CancelEventArgs _
  ) Handles MyBase.Closing

    '
    ' save the window information
    '
    CGlobals.Options.RestrictionList.SavePosition(MyBase.Handle)

  End Sub

  Private Sub OnLoadForm( _
   ByVal [sender] As Object, _
   ByVal args As EventArgs _
  ) Handles MyBase.Load

    '
    ' initialize window decorations
    '
    MyBase.Icon = CWindowIcons.Window

    '
    ' load window options
    '
    MyBase.TopMost = CGlobals.Options.RestrictionList.AlwaysOnTop
    ' The menu check mark always mirrors TopMost.
    m_optionsTopMost.Checked = MyBase.TopMost

    '
    ' load the window information
    '
    If (CGlobals.Options.RestrictionList.HasPositioning) Then
      ' Manual start position keeps the designer's CenterScreen setting from overriding the
      ' saved position.
      MyBase.StartPosition = FormStartPosition.Manual
      CGlobals.Options.RestrictionList.LoadPositionAndShow(MyBase.Handle)
    End If

    '
    ' evaluate the print capabilities
    '
    Try
      ' Any failure while querying installed printers leaves Print disabled, just as having no
      ' printer does.
      m_print.Enabled = _
        (System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0)
    Catch
      m_print.Enabled = False
    End Try

  End Sub

  Private Sub OnDateSelected( _
   ByVal [sender] As Object, _
   ByVal args As EventArgs _
  ) Handles m_dropDown.SelectedIndexChanged

    Dim tab As TabPage
    Dim row As DataRow

    '
    ' remove pages from the tab control
    '
    m_tabs.TabPages.Clear()

    '
    ' add pages
    '
    For Each row In _
     m_dtResList.Select( _
      "effective = '" & _
       DirectCast(m_dropDown.SelectedItem, DropDownItem).ListDate.ToString() & _
      "'", COLUMN_FORMAT)

      '
      ' create the page layout
      '
      tab = New TabPage(CType(row(COLUMN_FORMAT), String) & " Format")
      tab.Controls.Add(BuildTreeView(row))
      ' The restriction list id is kept in the tab's Tag because OnPrint reads it back with
      ' CType to a Guid, so every page added here needs that Tag.
      tab.Tag = CType(row(COLUMN_RESLISTID), System.Guid)
      m_tabs.TabPages.Add(tab)

    Next row

  End Sub

  Private Sub OnOptionsTopMost( _
   ByVal [sender] As Object, _
   ByVal args As EventArgs _
  ) Handles m_optionsTopMost.Click

    '
    ' toggle the top-most property
    '
    MyBase.TopMost = Not MyBase.TopMost
    m_optionsTopMost.Checked = MyBase.TopMost

    '
    ' save the option
    '
    CGlobals.Options.RestrictionList.AlwaysOnTop = MyBase.TopMost

  End Sub

  Private Sub OnPrint(ByVal [sender] As System.Object, ByVal args As System.EventArgs) Handles m_print.Click

    Dim controller As CPrintController
    Dim doc As CResListPrintDocument
    Dim items As CResListPrintItems

    '
    ' nothing to print without a selected list
    '
    If m_tabs.SelectedTab Is Nothing Then
      ' There are no tabs when nothing is bound or the selected date has no lists.
      Return
    End If

    '
    ' configure the print object
    '
    items = New CResListPrintItems( _
     CType(m_tabs.SelectedTab.Tag, System.Guid), _
     m_dbs _
    )
    doc = New CResListPrintDocument(items)
    ' Page and printer settings come from the shared print options.
    doc.DefaultPageSettings = CGlobals.Options.Print.PageSettings
    doc.PrinterSettings = CGlobals.Options.Print.PrinterSettings

    '
    ' specify the print document
    '
    controller = New CPrintController(doc)

    '
    ' show the form with a dialog
    '
    controller.ShowDialog(Me)
    controller.Dispose()

  End Sub

  '
  ' helper method(s)
  '
  Private Sub AddCardNodes( _
   ByVal node As TreeNode, _
   ByVal restriction As Integer, _
   ByVal row As DataRow _
  )
    Dim cards As New ArrayList()
    Dim child As DataRow

    '
    ' build a list of items
    '
    For Each child In row.GetChildRows("reslist_cards_to_reslist")

      '
      ' evaluate the restriction property
      '
      If CInt(child("RESTRICTION")) = restriction Then
        ' The card name comes from the parent Card row through the relation; the loop below
        ' casts each one to String.
        cards.Add( _
          child.GetParentRow("reslist_cards_to_card")("name") _
        )
      End If

    Next child

    '
    ' handle the case with zero items
    '
    If cards.Count = 0 Then
      ' An empty category still gets one child, so each heading always shows something.
      node.Nodes.Add(New TreeNode("<none>"))
      Return
    End If

    '
    ' Sort the items
    '
    cards.Sort()

    '
    ' add the items to the node
    '
    For Each item As String In cards
      node.Nodes.Add(New TreeNode(item))
    Next item

  End Sub

  Private Function BuildTreeView(ByVal row As DataRow) As TreeView

    Dim tree As New ZalreNo.Application.Controls.ReadOnlyTreeView()
    Dim child As TreeNode

    '
    ' configure the tree view
    '
    tree.BorderStyle = BorderStyle.None
    tree.Dock = DockStyle.Fill
    tree.ShowPlusMinus = False
    tree.ShowRootLines = False

    '
    ' add the root nodes
    '
    AddCardNodes(tree.Nodes.Add("Forbidden Cards"), 0, row)
    AddCardNodes(tree.Nodes.Add("Limited Cards"), 1, row)
    AddCardNodes(tree.Nodes.Add("Semi-Limited Cards"), 2, row)

    '
    ' make the top-level nodes bold
    '
    For Each child In tree.Nodes
      tree.MakeNodeBold(child)
    Next child

    '
    ' show all nodes
    '
    tree.ExpandAll()
    ' Nodes(0) always exists because three root nodes are added above.
    tree.SelectedNode = tree.Nodes(0)
    tree.Nodes(0).EnsureVisible()

    '
    ' disable editing
    '
    tree.ReadOnly = True

    '
    ' done
    '
    Return tree

  End Function

  Private Sub LoadComboBox()

    Dim list As New ArrayList()
    Dim effective As Date

    '
    ' clean existing data
    '
    m_dropDown.Items.Clear()
    m_dropDown.Text = String.Empty
    m_dropDown.Enabled = False

    '
    ' ensure we are bound to a database
    '
    If m_bound = False Then
      Return
    End If

    '
    ' get the unique dates into an array
    '
    For Each row As DataRow In m_dtResList.Rows
      ' ArrayList.Contains compares the boxed dates by value, time of day included, so each
      ' distinct value yields one drop-down entry.
      effective = CType(row(COLUMN_EFFECTIVE), Date)
      If Not list.Contains(effective) Then
        list.Add(effective)
      End If
    Next row

    '
    ' sort the array in descending order
    '
    list.Sort(CDataHelp.GenericDescComparer)

    '
    ' add the dates to the dropdown list
    '
    For Each item As Date In list
      m_dropDown.Items.Add( _
        New DropDownItem(item) _
      )
    Next item

    '
    ' select the first item in the combo box
    '
    If m_dropDown.Items.Count > 0 Then
      ' Setting the selection raises SelectedIndexChanged, so OnDateSelected builds the tabs for
      ' the newest date straight away.
      m_dropDown.SelectedItem = _
        m_dropDown.Items(0)
      ' With only one date there is nothing to choose, so the drop-down shows it but stays
      ' disabled.
      If m_dropDown.Items.Count > 1 Then
        m_dropDown.Enabled = True
      End If
    End If

  End Sub

End Class
