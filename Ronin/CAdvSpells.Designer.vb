Partial Class CAdvSpells
    Inherits ZalreNo.Application.Controls.TransparentUserControl

#Region " Windows Form Designer generated code "

    'CAdvSpells overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.m_groupBox = New ZalreNo.Application.Controls.CheckGroupBox
        Me.m_contextMenu = New System.Windows.Forms.ContextMenu
        Me.m_menuSelectAll = New System.Windows.Forms.MenuItem
        Me.m_menuClearAll = New System.Windows.Forms.MenuItem
        Me.m_ritual = New Ronin.CAdvCheckBox
        Me.m_quickPlay = New Ronin.CAdvCheckBox
        Me.m_field = New Ronin.CAdvCheckBox
        Me.m_equip = New Ronin.CAdvCheckBox
        Me.m_continuous = New Ronin.CAdvCheckBox
        Me.m_normal = New Ronin.CAdvCheckBox
        Me.m_groupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_groupBox
        '
        Me.m_groupBox.BackColor = System.Drawing.SystemColors.Window
        Me.m_groupBox.Checked = True
        Me.m_groupBox.Controls.Add(Me.m_ritual)
        Me.m_groupBox.Controls.Add(Me.m_quickPlay)
        Me.m_groupBox.Controls.Add(Me.m_field)
        Me.m_groupBox.Controls.Add(Me.m_equip)
        Me.m_groupBox.Controls.Add(Me.m_continuous)
        Me.m_groupBox.Controls.Add(Me.m_normal)
        Me.m_groupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_groupBox.Location = New System.Drawing.Point(0, 0)
        Me.m_groupBox.Name = "m_groupBox"
        Me.m_groupBox.Size = New System.Drawing.Size(112, 140)
        Me.m_groupBox.TabIndex = 0
        Me.m_groupBox.Text = "Spell Cards"
        '
        'm_contextMenu
        '
        Me.m_contextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_menuSelectAll, Me.m_menuClearAll})
        '
        'm_menuSelectAll
        '
        Me.m_menuSelectAll.Index = 0
        Me.m_menuSelectAll.Text = "&Select All"
        '
        'm_menuClearAll
        '
        Me.m_menuClearAll.Index = 1
        Me.m_menuClearAll.Text = "&Clear All"
        '
        'm_ritual
        '
        Me.m_ritual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_ritual.Location = New System.Drawing.Point(12, 104)
        Me.m_ritual.Name = "m_ritual"
        Me.m_ritual.Size = New System.Drawing.Size(80, 16)
        Me.m_ritual.TabIndex = 6
        Me.m_ritual.Text = "Ritual"
        '
        'm_quickPlay
        '
        Me.m_quickPlay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_quickPlay.Location = New System.Drawing.Point(12, 88)
        Me.m_quickPlay.Name = "m_quickPlay"
        Me.m_quickPlay.Size = New System.Drawing.Size(80, 16)
        Me.m_quickPlay.TabIndex = 5
        Me.m_quickPlay.Text = "Quick-Play"
        '
        'm_field
        '
        Me.m_field.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_field.Location = New System.Drawing.Point(12, 72)
        Me.m_field.Name = "m_field"
        Me.m_field.Size = New System.Drawing.Size(80, 16)
        Me.m_field.TabIndex = 4
        Me.m_field.Text = "Field"
        '
        'm_equip
        '
        Me.m_equip.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_equip.Location = New System.Drawing.Point(12, 56)
        Me.m_equip.Name = "m_equip"
        Me.m_equip.Size = New System.Drawing.Size(80, 16)
        Me.m_equip.TabIndex = 3
        Me.m_equip.Text = "Equip"
        '
        'm_continuous
        '
        Me.m_continuous.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_continuous.Location = New System.Drawing.Point(12, 40)
        Me.m_continuous.Name = "m_continuous"
        Me.m_continuous.Size = New System.Drawing.Size(80, 16)
        Me.m_continuous.TabIndex = 2
        Me.m_continuous.Text = "Continuous"
        '
        'm_normal
        '
        Me.m_normal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_normal.Location = New System.Drawing.Point(12, 24)
        Me.m_normal.Name = "m_normal"
        Me.m_normal.Size = New System.Drawing.Size(80, 16)
        Me.m_normal.TabIndex = 1
        Me.m_normal.Text = "Normal"
        '
        'CAdvSpells
        '
        Me.ContextMenu = Me.m_contextMenu
        Me.Controls.Add(Me.m_groupBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CAdvSpells"
        Me.Size = New System.Drawing.Size(112, 140)
        Me.m_groupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents m_groupBox As ZalreNo.Application.Controls.CheckGroupBox
    Friend WithEvents m_normal As CAdvCheckBox
    Friend WithEvents m_continuous As CAdvCheckBox
    Friend WithEvents m_equip As CAdvCheckBox
    Friend WithEvents m_ritual As CAdvCheckBox
    Friend WithEvents m_quickPlay As CAdvCheckBox
    Friend WithEvents m_field As CAdvCheckBox
    Friend WithEvents m_contextMenu As ContextMenu
    Friend WithEvents m_menuSelectAll As MenuItem
    Friend WithEvents m_menuClearAll As MenuItem
End Class
