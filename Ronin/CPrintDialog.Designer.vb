<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CPrintDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents m_imageList As System.Windows.Forms.ImageList
    Friend WithEvents m_pageSetupDialog As System.Windows.Forms.PageSetupDialog
    Friend WithEvents m_background As ZalreNo.Application.Controls.GradientPanel
    Friend WithEvents m_folderList As System.Windows.Forms.ListView
    Friend WithEvents m_listColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents m_cancel As System.Windows.Forms.Button
    Friend WithEvents m_ok As System.Windows.Forms.Button
    Friend WithEvents m_onlyRulings As System.Windows.Forms.CheckBox
    Friend WithEvents m_setup As System.Windows.Forms.Button
    Friend WithEvents m_favoritesFolder As System.Windows.Forms.RadioButton
    Friend WithEvents m_selectedCard As System.Windows.Forms.RadioButton
    Friend WithEvents m_setSpoiler As System.Windows.Forms.RadioButton
    Friend WithEvents m_setChecklist As System.Windows.Forms.RadioButton
    Friend WithEvents m_setRulings As System.Windows.Forms.RadioButton
    Friend WithEvents m_allRulings As System.Windows.Forms.RadioButton
    Friend WithEvents m_topPanel As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CPrintDialog))
        Me.m_pageSetupDialog = New System.Windows.Forms.PageSetupDialog
        Me.m_imageList = New System.Windows.Forms.ImageList(Me.components)
        Me.m_background = New ZalreNo.Application.Controls.GradientPanel
        Me.m_folderList = New System.Windows.Forms.ListView
        Me.m_listColumn = New System.Windows.Forms.ColumnHeader
        Me.m_bottomPanel = New System.Windows.Forms.Panel
        Me.m_setRulings = New System.Windows.Forms.RadioButton
        Me.m_setSpoiler = New System.Windows.Forms.RadioButton
        Me.m_setChecklist = New System.Windows.Forms.RadioButton
        Me.m_onlyRulings = New System.Windows.Forms.CheckBox
        Me.m_ok = New System.Windows.Forms.Button
        Me.m_cancel = New System.Windows.Forms.Button
        Me.m_topPanel = New System.Windows.Forms.Panel
        Me.m_allRulings = New System.Windows.Forms.RadioButton
        Me.m_setup = New System.Windows.Forms.Button
        Me.m_favoritesFolder = New System.Windows.Forms.RadioButton
        Me.m_selectedCard = New System.Windows.Forms.RadioButton
        Me.m_background.SuspendLayout()
        Me.m_bottomPanel.SuspendLayout()
        Me.m_topPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_imageList
        '
        Me.m_imageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.m_imageList.ImageStream = CType(resources.GetObject("m_imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.m_imageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'm_background
        '
        Me.m_background.Controls.Add(Me.m_folderList)
        Me.m_background.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_background.EndColor = System.Drawing.SystemColors.Control
        Me.m_background.Location = New System.Drawing.Point(0, 64)
        Me.m_background.Name = "m_background"
        Me.m_background.Size = New System.Drawing.Size(386, 113)
        Me.m_background.StartColor = System.Drawing.SystemColors.Control
        Me.m_background.Style = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.m_background.TabIndex = 0
        '
        'm_folderList
        '
        Me.m_folderList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.m_listColumn})
        Me.m_folderList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.m_folderList.HideSelection = False
        Me.m_folderList.Location = New System.Drawing.Point(28, 4)
        Me.m_folderList.MultiSelect = False
        Me.m_folderList.Name = "m_folderList"
        Me.m_folderList.Size = New System.Drawing.Size(352, 104)
        Me.m_folderList.SmallImageList = Me.m_imageList
        Me.m_folderList.TabIndex = 16
        Me.m_folderList.View = System.Windows.Forms.View.Details
        '
        'm_listColumn
        '
        Me.m_listColumn.Text = "Folder"
        Me.m_listColumn.Width = 280
        '
        'm_bottomPanel
        '
        Me.m_bottomPanel.BackColor = System.Drawing.SystemColors.Control
        Me.m_bottomPanel.Controls.Add(Me.m_setRulings)
        Me.m_bottomPanel.Controls.Add(Me.m_setSpoiler)
        Me.m_bottomPanel.Controls.Add(Me.m_setChecklist)
        Me.m_bottomPanel.Controls.Add(Me.m_onlyRulings)
        Me.m_bottomPanel.Controls.Add(Me.m_ok)
        Me.m_bottomPanel.Controls.Add(Me.m_cancel)
        Me.m_bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.m_bottomPanel.Location = New System.Drawing.Point(0, 177)
        Me.m_bottomPanel.Name = "m_bottomPanel"
        Me.m_bottomPanel.Size = New System.Drawing.Size(386, 96)
        Me.m_bottomPanel.TabIndex = 18
        '
        'm_setRulings
        '
        Me.m_setRulings.AutoCheck = False
        Me.m_setRulings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_setRulings.Location = New System.Drawing.Point(8, 0)
        Me.m_setRulings.Name = "m_setRulings"
        Me.m_setRulings.Size = New System.Drawing.Size(160, 16)
        Me.m_setRulings.TabIndex = 23
        Me.m_setRulings.Text = "Selected set rulings"
        '
        'm_setSpoiler
        '
        Me.m_setSpoiler.AutoCheck = False
        Me.m_setSpoiler.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_setSpoiler.Location = New System.Drawing.Point(8, 40)
        Me.m_setSpoiler.Name = "m_setSpoiler"
        Me.m_setSpoiler.Size = New System.Drawing.Size(160, 16)
        Me.m_setSpoiler.TabIndex = 22
        Me.m_setSpoiler.Text = "Selected set spoiler"
        '
        'm_setChecklist
        '
        Me.m_setChecklist.AutoCheck = False
        Me.m_setChecklist.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_setChecklist.Location = New System.Drawing.Point(8, 20)
        Me.m_setChecklist.Name = "m_setChecklist"
        Me.m_setChecklist.Size = New System.Drawing.Size(160, 16)
        Me.m_setChecklist.TabIndex = 21
        Me.m_setChecklist.Text = "Selected set checklist"
        '
        'm_onlyRulings
        '
        Me.m_onlyRulings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_onlyRulings.Location = New System.Drawing.Point(16, 72)
        Me.m_onlyRulings.Name = "m_onlyRulings"
        Me.m_onlyRulings.Size = New System.Drawing.Size(176, 16)
        Me.m_onlyRulings.TabIndex = 18
        Me.m_onlyRulings.Text = "Only print cards with rulings"
        '
        'm_ok
        '
        Me.m_ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.m_ok.Enabled = False
        Me.m_ok.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_ok.Location = New System.Drawing.Point(226, 68)
        Me.m_ok.Name = "m_ok"
        Me.m_ok.TabIndex = 12
        Me.m_ok.Text = "OK"
        '
        'm_cancel
        '
        Me.m_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.m_cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_cancel.Location = New System.Drawing.Point(306, 68)
        Me.m_cancel.Name = "m_cancel"
        Me.m_cancel.TabIndex = 11
        Me.m_cancel.Text = "Cancel"
        '
        'm_topPanel
        '
        Me.m_topPanel.Controls.Add(Me.m_allRulings)
        Me.m_topPanel.Controls.Add(Me.m_setup)
        Me.m_topPanel.Controls.Add(Me.m_favoritesFolder)
        Me.m_topPanel.Controls.Add(Me.m_selectedCard)
        Me.m_topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_topPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_topPanel.Name = "m_topPanel"
        Me.m_topPanel.Size = New System.Drawing.Size(386, 64)
        Me.m_topPanel.TabIndex = 19
        '
        'm_allRulings
        '
        Me.m_allRulings.AutoCheck = False
        Me.m_allRulings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_allRulings.Location = New System.Drawing.Point(8, 28)
        Me.m_allRulings.Name = "m_allRulings"
        Me.m_allRulings.Size = New System.Drawing.Size(250, 16)
        Me.m_allRulings.TabIndex = 25
        Me.m_allRulings.Text = "Complete rulings booklet (online mode only)"
        '
        'm_setup
        '
        Me.m_setup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_setup.Location = New System.Drawing.Point(306, 8)
        Me.m_setup.Name = "m_setup"
        Me.m_setup.TabIndex = 24
        Me.m_setup.Text = "Setup..."
        '
        'm_favoritesFolder
        '
        Me.m_favoritesFolder.AutoCheck = False
        Me.m_favoritesFolder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_favoritesFolder.Location = New System.Drawing.Point(8, 48)
        Me.m_favoritesFolder.Name = "m_favoritesFolder"
        Me.m_favoritesFolder.Size = New System.Drawing.Size(304, 16)
        Me.m_favoritesFolder.TabIndex = 23
        Me.m_favoritesFolder.Text = "Rulings booklet from Favorites folder (select one)"
        '
        'm_selectedCard
        '
        Me.m_selectedCard.AutoCheck = False
        Me.m_selectedCard.BackColor = System.Drawing.SystemColors.Control
        Me.m_selectedCard.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_selectedCard.Location = New System.Drawing.Point(8, 8)
        Me.m_selectedCard.Name = "m_selectedCard"
        Me.m_selectedCard.Size = New System.Drawing.Size(250, 16)
        Me.m_selectedCard.TabIndex = 22
        Me.m_selectedCard.Text = "Selected card rulings"
        '
        'CPrintDialog
        '
        Me.AcceptButton = Me.m_ok
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.m_cancel
        Me.ClientSize = New System.Drawing.Size(386, 273)
        Me.Controls.Add(Me.m_background)
        Me.Controls.Add(Me.m_topPanel)
        Me.Controls.Add(Me.m_bottomPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CPrintDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print"
        Me.m_background.ResumeLayout(False)
        Me.m_bottomPanel.ResumeLayout(False)
        Me.m_topPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
