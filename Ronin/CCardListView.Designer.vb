Partial Class CCardListView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents m_listView As ZalreNo.Application.Controls.NoFlickerListView
    Friend WithEvents m_listViewColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_topPanel As System.Windows.Forms.Panel
    Friend WithEvents m_writeIn As ZalreNo.Application.Controls.AutoCompleteTextBox
    Friend WithEvents m_contextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents m_sortMenu As System.Windows.Forms.MenuItem
    Friend WithEvents m_sortAscending As System.Windows.Forms.MenuItem
    Friend WithEvents m_sortDescending As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents m_contextCopy As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.m_listView = New ZalreNo.Application.Controls.NoFlickerListView
        Me.m_listViewColumn = New System.Windows.Forms.ColumnHeader
        Me.m_contextMenu = New System.Windows.Forms.ContextMenu
        Me.m_sortMenu = New System.Windows.Forms.MenuItem
        Me.m_sortAscending = New System.Windows.Forms.MenuItem
        Me.m_sortDescending = New System.Windows.Forms.MenuItem
        Me.m_topPanel = New System.Windows.Forms.Panel
        Me.m_writeIn = New ZalreNo.Application.Controls.AutoCompleteTextBox
        Me.m_contextSep1 = New System.Windows.Forms.MenuItem
        Me.m_contextCopy = New System.Windows.Forms.MenuItem
        Me.m_topPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_listView
        '
        Me.m_listView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.m_listView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.m_listViewColumn})
        Me.m_listView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_listView.FullRowSelect = True
        Me.m_listView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.m_listView.HideSelection = False
        Me.m_listView.Location = New System.Drawing.Point(0, 28)
        Me.m_listView.MultiSelect = False
        Me.m_listView.Name = "m_listView"
        Me.m_listView.Size = New System.Drawing.Size(236, 296)
        Me.m_listView.TabIndex = 2
        Me.m_listView.View = System.Windows.Forms.View.Details
        '
        'm_contextMenu
        '
        Me.m_contextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_sortMenu, Me.m_contextSep1, Me.m_contextCopy})
        '
        'm_sortMenu
        '
        Me.m_sortMenu.Index = 0
        Me.m_sortMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_sortAscending, Me.m_sortDescending})
        Me.m_sortMenu.Text = "&Sort Cards"
        '
        'm_sortAscending
        '
        Me.m_sortAscending.Checked = True
        Me.m_sortAscending.Index = 0
        Me.m_sortAscending.RadioCheck = True
        Me.m_sortAscending.Text = "&Ascending"
        '
        'm_sortDescending
        '
        Me.m_sortDescending.Index = 1
        Me.m_sortDescending.RadioCheck = True
        Me.m_sortDescending.Text = "&Descending"
        '
        'm_topPanel
        '
        Me.m_topPanel.Controls.Add(Me.m_writeIn)
        Me.m_topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_topPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_topPanel.Name = "m_topPanel"
        Me.m_topPanel.Size = New System.Drawing.Size(236, 28)
        Me.m_topPanel.TabIndex = 3
        '
        'm_writeIn
        '
        Me.m_writeIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_writeIn.CausesValidation = False
        Me.m_writeIn.Location = New System.Drawing.Point(4, 4)
        Me.m_writeIn.Name = "m_writeIn"
        Me.m_writeIn.Size = New System.Drawing.Size(228, 21)
        Me.m_writeIn.TabIndex = 2
        Me.m_writeIn.Text = ""
        '
        'm_contextSep1
        '
        Me.m_contextSep1.Index = 1
        Me.m_contextSep1.Text = "-"
        '
        'm_contextCopy
        '
        Me.m_contextCopy.Index = 2
        Me.m_contextCopy.Text = "&Copy Card List"
        '
        'CCardListView
        '
        Me.ContextMenu = Me.m_contextMenu
        Me.Controls.Add(Me.m_listView)
        Me.Controls.Add(Me.m_topPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CCardListView"
        Me.Size = New System.Drawing.Size(236, 324)
        Me.m_topPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
