<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CCardWorkspace
    Inherits ZalreNo.Application.Controls.TransparentUserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents m_text As ZalreNo.Application.Controls.TextBlock
    Friend WithEvents m_stats As ZalreNo.Application.Controls.TextBlock
    Friend WithEvents m_name As ZalreNo.Application.Controls.TextBlock
    Friend WithEvents m_rulingsPanel As ZalreNo.Application.Controls.TaskPanePanel
    Friend WithEvents m_padding As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents m_rulings As System.Windows.Forms.RichTextBox
    Friend WithEvents m_lowerPanel As System.Windows.Forms.Panel
    Friend WithEvents m_addFavorite As System.Windows.Forms.LinkLabel
    Friend WithEvents m_linkBox As System.Windows.Forms.PictureBox
    Friend WithEvents m_printBox As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CCardWorkspace))
    Me.m_rulingsPanel = New ZalreNo.Application.Controls.TaskPanePanel
    Me.m_rulings = New System.Windows.Forms.RichTextBox
    Me.m_contextMenu = New System.Windows.Forms.ContextMenu
    Me.m_copyData = New System.Windows.Forms.MenuItem
    Me.m_copyRulings = New System.Windows.Forms.MenuItem
    Me.m_contextSep1 = New System.Windows.Forms.MenuItem
    Me.m_copyAll = New System.Windows.Forms.MenuItem
    Me.m_text = New ZalreNo.Application.Controls.TextBlock
    Me.m_stats = New ZalreNo.Application.Controls.TextBlock
    Me.m_name = New ZalreNo.Application.Controls.TextBlock
    Me.m_padding = New System.Windows.Forms.Label
    Me.m_lowerPanel = New System.Windows.Forms.Panel
    Me.m_addFavorite = New System.Windows.Forms.LinkLabel
    Me.m_linkBox = New System.Windows.Forms.PictureBox
    Me.m_printBox = New System.Windows.Forms.PictureBox
    Me.m_rulingsPanel.SuspendLayout()
    Me.m_lowerPanel.SuspendLayout()
    Me.SuspendLayout()
    '
    'm_rulingsPanel
    '
    Me.m_rulingsPanel.BackColor = System.Drawing.SystemColors.Window
    Me.m_rulingsPanel.Caption = Nothing
    Me.m_rulingsPanel.Controls.Add(Me.m_rulings)
    Me.m_rulingsPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_rulingsPanel.DockPadding.All = 4
    Me.m_rulingsPanel.Location = New System.Drawing.Point(0, 66)
    Me.m_rulingsPanel.Name = "m_rulingsPanel"
    Me.m_rulingsPanel.Size = New System.Drawing.Size(496, 324)
    Me.m_rulingsPanel.TabIndex = 5
    '
    'm_rulings
    '
    Me.m_rulings.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.m_rulings.ContextMenu = Me.m_contextMenu
    Me.m_rulings.DetectUrls = False
    Me.m_rulings.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_rulings.Location = New System.Drawing.Point(4, 4)
    Me.m_rulings.Name = "m_rulings"
    Me.m_rulings.ReadOnly = True
    Me.m_rulings.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
    Me.m_rulings.Size = New System.Drawing.Size(488, 316)
    Me.m_rulings.TabIndex = 0
    Me.m_rulings.Text = ""
    '
    'm_contextMenu
    '
    Me.m_contextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_copyData, Me.m_copyRulings, Me.m_contextSep1, Me.m_copyAll})
    '
    'm_copyData
    '
    Me.m_copyData.Index = 0
    Me.m_copyData.Text = "Copy &Data"
    '
    'm_copyRulings
    '
    Me.m_copyRulings.Index = 1
    Me.m_copyRulings.Text = "Copy &Rulings"
    '
    'm_contextSep1
    '
    Me.m_contextSep1.Index = 2
    Me.m_contextSep1.Text = "-"
    '
    'm_copyAll
    '
    Me.m_copyAll.Index = 3
    Me.m_copyAll.Text = "Copy &All"
    '
    'm_text
    '
    Me.m_text.Dock = System.Windows.Forms.DockStyle.Top
    Me.m_text.DockPadding.All = 1
    Me.m_text.Location = New System.Drawing.Point(0, 38)
    Me.m_text.Multiline = True
    Me.m_text.Name = "m_text"
    Me.m_text.Size = New System.Drawing.Size(496, 22)
    Me.m_text.TabIndex = 8
    '
    'm_stats
    '
    Me.m_stats.Dock = System.Windows.Forms.DockStyle.Top
    Me.m_stats.DockPadding.All = 1
    Me.m_stats.Location = New System.Drawing.Point(0, 18)
    Me.m_stats.Multiline = False
    Me.m_stats.Name = "m_stats"
    Me.m_stats.Size = New System.Drawing.Size(496, 20)
    Me.m_stats.TabIndex = 7
    '
    'm_name
    '
    Me.m_name.Dock = System.Windows.Forms.DockStyle.Top
    Me.m_name.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.m_name.Location = New System.Drawing.Point(0, 0)
    Me.m_name.Multiline = False
    Me.m_name.Name = "m_name"
    Me.m_name.Size = New System.Drawing.Size(496, 18)
    Me.m_name.TabIndex = 6
    '
    'm_padding
    '
    Me.m_padding.BackColor = System.Drawing.Color.Transparent
    Me.m_padding.Dock = System.Windows.Forms.DockStyle.Top
    Me.m_padding.Location = New System.Drawing.Point(0, 60)
    Me.m_padding.Name = "m_padding"
    Me.m_padding.Size = New System.Drawing.Size(496, 6)
    Me.m_padding.TabIndex = 9
    '
    'm_lowerPanel
    '
    Me.m_lowerPanel.Controls.Add(Me.m_addFavorite)
    Me.m_lowerPanel.Controls.Add(Me.m_linkBox)
    Me.m_lowerPanel.Controls.Add(Me.m_printBox)
    Me.m_lowerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.m_lowerPanel.Location = New System.Drawing.Point(0, 390)
    Me.m_lowerPanel.Name = "m_lowerPanel"
    Me.m_lowerPanel.Size = New System.Drawing.Size(496, 18)
    Me.m_lowerPanel.TabIndex = 10
    '
    'm_addFavorite
    '
    Me.m_addFavorite.ActiveLinkColor = System.Drawing.SystemColors.GrayText
    Me.m_addFavorite.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_addFavorite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.m_addFavorite.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.m_addFavorite.Location = New System.Drawing.Point(20, 0)
    Me.m_addFavorite.Name = "m_addFavorite"
    Me.m_addFavorite.Size = New System.Drawing.Size(456, 18)
    Me.m_addFavorite.TabIndex = 0
    Me.m_addFavorite.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    Me.m_addFavorite.VisitedLinkColor = System.Drawing.SystemColors.HotTrack
    '
    'm_linkBox
    '
    Me.m_linkBox.Cursor = System.Windows.Forms.Cursors.Hand
    Me.m_linkBox.Dock = System.Windows.Forms.DockStyle.Left
    Me.m_linkBox.Image = CType(resources.GetObject("m_linkBox.Image"), System.Drawing.Image)
    Me.m_linkBox.Location = New System.Drawing.Point(0, 0)
    Me.m_linkBox.Name = "m_linkBox"
    Me.m_linkBox.Size = New System.Drawing.Size(20, 18)
    Me.m_linkBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.m_linkBox.TabIndex = 1
    Me.m_linkBox.TabStop = False
    '
    'm_printBox
    '
    Me.m_printBox.Cursor = System.Windows.Forms.Cursors.Hand
    Me.m_printBox.Dock = System.Windows.Forms.DockStyle.Right
    Me.m_printBox.Image = CType(resources.GetObject("m_printBox.Image"), System.Drawing.Image)
    Me.m_printBox.Location = New System.Drawing.Point(476, 0)
    Me.m_printBox.Name = "m_printBox"
    Me.m_printBox.Size = New System.Drawing.Size(20, 18)
    Me.m_printBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.m_printBox.TabIndex = 2
    Me.m_printBox.TabStop = False
    '
    'CCardWorkspace
    '
    Me.ContextMenu = Me.m_contextMenu
    Me.Controls.Add(Me.m_rulingsPanel)
    Me.Controls.Add(Me.m_padding)
    Me.Controls.Add(Me.m_text)
    Me.Controls.Add(Me.m_stats)
    Me.Controls.Add(Me.m_name)
    Me.Controls.Add(Me.m_lowerPanel)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Name = "CCardWorkspace"
    Me.Size = New System.Drawing.Size(496, 408)
    Me.m_rulingsPanel.ResumeLayout(False)
    Me.m_lowerPanel.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents m_contextMenu As System.Windows.Forms.ContextMenu
  Friend WithEvents m_copyData As System.Windows.Forms.MenuItem
  Friend WithEvents m_copyRulings As System.Windows.Forms.MenuItem
  Friend WithEvents m_contextSep1 As System.Windows.Forms.MenuItem
  Friend WithEvents m_copyAll As System.Windows.Forms.MenuItem

End Class
