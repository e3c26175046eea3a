Partial Class CAdvMonsters
    Inherits ZalreNo.Application.Controls.TransparentUserControl

    Friend WithEvents m_stats As CAdvStats
    Friend WithEvents m_menuClearAllStats As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuClearAllTypes As System.Windows.Forms.MenuItem
    Friend WithEvents m_groupBox As ZalreNo.Application.Controls.CheckGroupBox
    Friend WithEvents m_menuClearAllAttrs As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuClearAllEffect As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuClearAllNonEffect As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuSelectAllTypes As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuSelectAllAttrs As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuSelectAllEffect As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuSelectAllNonEffect As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents m_static1 As System.Windows.Forms.Label
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents m_static2 As System.Windows.Forms.Label
    Friend WithEvents m_attributes As CAdvAttributes
    Friend WithEvents m_types As CAdvTypes
    Friend WithEvents m_unionEffect As System.Windows.Forms.CheckBox
    Friend WithEvents m_toonEffect As System.Windows.Forms.CheckBox
    Friend WithEvents m_spiritEffect As System.Windows.Forms.CheckBox
    Friend WithEvents m_ritualEffect As System.Windows.Forms.CheckBox
    Friend WithEvents m_fusionEffect As System.Windows.Forms.CheckBox
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents m_normalEffect As System.Windows.Forms.CheckBox
    Friend WithEvents m_ritual As System.Windows.Forms.CheckBox
    Friend WithEvents m_fusion As System.Windows.Forms.CheckBox
    Friend WithEvents m_normal As System.Windows.Forms.CheckBox
    Friend WithEvents m_contextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code"

    Protected Overloads Overrides Sub Dispose( _
        ByVal disposing As Boolean)

        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.m_groupBox = New ZalreNo.Application.Controls.CheckGroupBox
        Me.m_stats = New Ronin.CAdvStats
        Me.m_types = New Ronin.CAdvTypes
        Me.m_attributes = New Ronin.CAdvAttributes
        Me.m_static2 = New System.Windows.Forms.Label
        Me.m_static1 = New System.Windows.Forms.Label
        Me.m_ritual = New System.Windows.Forms.CheckBox
        Me.m_fusion = New System.Windows.Forms.CheckBox
        Me.m_normal = New System.Windows.Forms.CheckBox
        Me.m_unionEffect = New System.Windows.Forms.CheckBox
        Me.m_toonEffect = New System.Windows.Forms.CheckBox
        Me.m_spiritEffect = New System.Windows.Forms.CheckBox
        Me.m_ritualEffect = New System.Windows.Forms.CheckBox
        Me.m_fusionEffect = New System.Windows.Forms.CheckBox
        Me.m_normalEffect = New System.Windows.Forms.CheckBox
        Me.m_contextMenu = New System.Windows.Forms.ContextMenu
        Me.m_menuSelectAll = New System.Windows.Forms.MenuItem
        Me.m_menuSelectAllNonEffect = New System.Windows.Forms.MenuItem
        Me.m_menuSelectAllEffect = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.m_menuSelectAllAttrs = New System.Windows.Forms.MenuItem
        Me.m_menuSelectAllTypes = New System.Windows.Forms.MenuItem
        Me.m_menuClearAll = New System.Windows.Forms.MenuItem
        Me.m_menuClearAllNonEffect = New System.Windows.Forms.MenuItem
        Me.m_menuClearAllEffect = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.m_menuClearAllAttrs = New System.Windows.Forms.MenuItem
        Me.m_menuClearAllTypes = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.m_menuClearAllStats = New System.Windows.Forms.MenuItem
        Me.m_groupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_groupBox
        '
        Me.m_groupBox.BackColor = System.Drawing.SystemColors.Window
        Me.m_groupBox.Checked = True
        Me.m_groupBox.Controls.Add(Me.m_stats)
        Me.m_groupBox.Controls.Add(Me.m_types)
        Me.m_groupBox.Controls.Add(Me.m_attributes)
        Me.m_groupBox.Controls.Add(Me.m_static2)
        Me.m_groupBox.Controls.Add(Me.m_static1)
        Me.m_groupBox.Controls.Add(Me.m_ritual)
        Me.m_groupBox.Controls.Add(Me.m_fusion)
        Me.m_groupBox.Controls.Add(Me.m_normal)
        Me.m_groupBox.Controls.Add(Me.m_unionEffect)
        Me.m_groupBox.Controls.Add(Me.m_toonEffect)
        Me.m_groupBox.Controls.Add(Me.m_spiritEffect)
        Me.m_groupBox.Controls.Add(Me.m_ritualEffect)
        Me.m_groupBox.Controls.Add(Me.m_fusionEffect)
        Me.m_groupBox.Controls.Add(Me.m_normalEffect)
        Me.m_groupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_groupBox.Location = New System.Drawing.Point(0, 0)
        Me.m_groupBox.Name = "m_groupBox"
        Me.m_groupBox.Size = New System.Drawing.Size(472, 204)
        Me.m_groupBox.TabIndex = 0
        Me.m_groupBox.Text = "Monster Cards"
        '
        'm_stats
        '
        Me.m_stats.BackColor = System.Drawing.Color.Transparent
        Me.m_stats.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_stats.Location = New System.Drawing.Point(4, 144)
        Me.m_stats.Name = "m_stats"
        Me.m_stats.Size = New System.Drawing.Size(348, 32)
        Me.m_stats.TabIndex = 14
        '
        'm_types
        '
        Me.m_types.BackColor = System.Drawing.Color.Transparent
        Me.m_types.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_types.Location = New System.Drawing.Point(224, 16)
        Me.m_types.Name = "m_types"
        Me.m_types.Size = New System.Drawing.Size(124, 124)
        Me.m_types.TabIndex = 13
        '
        'm_attributes
        '
        Me.m_attributes.BackColor = System.Drawing.Color.Transparent
        Me.m_attributes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_attributes.Location = New System.Drawing.Point(140, 16)
        Me.m_attributes.Name = "m_attributes"
        Me.m_attributes.Size = New System.Drawing.Size(80, 124)
        Me.m_attributes.TabIndex = 12
        '
        'm_static2
        '
        Me.m_static2.Location = New System.Drawing.Point(72, 24)
        Me.m_static2.Name = "m_static2"
        Me.m_static2.Size = New System.Drawing.Size(44, 16)
        Me.m_static2.TabIndex = 11
        Me.m_static2.Text = "Effect"
        '
        'm_static1
        '
        Me.m_static1.Location = New System.Drawing.Point(8, 24)
        Me.m_static1.Name = "m_static1"
        Me.m_static1.Size = New System.Drawing.Size(60, 16)
        Me.m_static1.TabIndex = 10
        Me.m_static1.Text = "Standard"
        '
        'm_ritual
        '
        Me.m_ritual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_ritual.Location = New System.Drawing.Point(12, 76)
        Me.m_ritual.Name = "m_ritual"
        Me.m_ritual.Size = New System.Drawing.Size(64, 16)
        Me.m_ritual.TabIndex = 9
        Me.m_ritual.Text = "Ritual"
        '
        'm_fusion
        '
        Me.m_fusion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_fusion.Location = New System.Drawing.Point(12, 60)
        Me.m_fusion.Name = "m_fusion"
        Me.m_fusion.Size = New System.Drawing.Size(64, 16)
        Me.m_fusion.TabIndex = 8
        Me.m_fusion.Text = "Fusion"
        '
        'm_normal
        '
        Me.m_normal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_normal.Location = New System.Drawing.Point(12, 44)
        Me.m_normal.Name = "m_normal"
        Me.m_normal.Size = New System.Drawing.Size(64, 16)
        Me.m_normal.TabIndex = 7
        Me.m_normal.Text = "Normal"
        '
        'm_unionEffect
        '
        Me.m_unionEffect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_unionEffect.Location = New System.Drawing.Point(76, 124)
        Me.m_unionEffect.Name = "m_unionEffect"
        Me.m_unionEffect.Size = New System.Drawing.Size(64, 16)
        Me.m_unionEffect.TabIndex = 6
        Me.m_unionEffect.Text = "Union"
        '
        'm_toonEffect
        '
        Me.m_toonEffect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_toonEffect.Location = New System.Drawing.Point(76, 108)
        Me.m_toonEffect.Name = "m_toonEffect"
        Me.m_toonEffect.Size = New System.Drawing.Size(64, 16)
        Me.m_toonEffect.TabIndex = 5
        Me.m_toonEffect.Text = "Toon"
        '
        'm_spiritEffect
        '
        Me.m_spiritEffect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_spiritEffect.Location = New System.Drawing.Point(76, 92)
        Me.m_spiritEffect.Name = "m_spiritEffect"
        Me.m_spiritEffect.Size = New System.Drawing.Size(64, 16)
        Me.m_spiritEffect.TabIndex = 4
        Me.m_spiritEffect.Text = "Spirit"
        '
        'm_ritualEffect
        '
        Me.m_ritualEffect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_ritualEffect.Location = New System.Drawing.Point(76, 76)
        Me.m_ritualEffect.Name = "m_ritualEffect"
        Me.m_ritualEffect.Size = New System.Drawing.Size(64, 16)
        Me.m_ritualEffect.TabIndex = 3
        Me.m_ritualEffect.Text = "Ritual"
        '
        'm_fusionEffect
        '
        Me.m_fusionEffect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_fusionEffect.Location = New System.Drawing.Point(76, 60)
        Me.m_fusionEffect.Name = "m_fusionEffect"
        Me.m_fusionEffect.Size = New System.Drawing.Size(64, 16)
        Me.m_fusionEffect.TabIndex = 2
        Me.m_fusionEffect.Text = "Fusion"
        '
        'm_normalEffect
        '
        Me.m_normalEffect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_normalEffect.Location = New System.Drawing.Point(76, 44)
        Me.m_normalEffect.Name = "m_normalEffect"
        Me.m_normalEffect.Size = New System.Drawing.Size(64, 16)
        Me.m_normalEffect.TabIndex = 1
        Me.m_normalEffect.Text = "Normal"
        '
        'm_contextMenu
        '
        Me.m_contextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_menuSelectAll, Me.m_menuClearAll})
        '
        'm_menuSelectAll
        '
        Me.m_menuSelectAll.Index = 0
        Me.m_menuSelectAll.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_menuSelectAllNonEffect, Me.m_menuSelectAllEffect, Me.MenuItem4, Me.m_menuSelectAllAttrs, Me.m_menuSelectAllTypes})
        Me.m_menuSelectAll.Text = "&Select All"
        '
        'm_menuSelectAllNonEffect
        '
        Me.m_menuSelectAllNonEffect.Index = 0
        Me.m_menuSelectAllNonEffect.Text = "&Standard Monsters"
        '
        'm_menuSelectAllEffect
        '
        Me.m_menuSelectAllEffect.Index = 1
        Me.m_menuSelectAllEffect.Text = "&Effect Monsters"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "-"
        '
        'm_menuSelectAllAttrs
        '
        Me.m_menuSelectAllAttrs.Index = 3
        Me.m_menuSelectAllAttrs.Text = "&Attributes"
        '
        'm_menuSelectAllTypes
        '
        Me.m_menuSelectAllTypes.Index = 4
        Me.m_menuSelectAllTypes.Text = "&Types"
        '
        'm_menuClearAll
        '
        Me.m_menuClearAll.Index = 1
        Me.m_menuClearAll.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_menuClearAllNonEffect, Me.m_menuClearAllEffect, Me.MenuItem10, Me.m_menuClearAllAttrs, Me.m_menuClearAllTypes, Me.MenuItem13, Me.m_menuClearAllStats})
        Me.m_menuClearAll.Text = "&Clear All"
        '
        'm_menuClearAllNonEffect
        '
        Me.m_menuClearAllNonEffect.Index = 0
        Me.m_menuClearAllNonEffect.Text = "&Standard Monsters"
        '
        'm_menuClearAllEffect
        '
        Me.m_menuClearAllEffect.Index = 1
        Me.m_menuClearAllEffect.Text = "&Effect Monsters"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 2
        Me.MenuItem10.Text = "-"
        '
        'm_menuClearAllAttrs
        '
        Me.m_menuClearAllAttrs.Index = 3
        Me.m_menuClearAllAttrs.Text = "&Attributes"
        '
        'm_menuClearAllTypes
        '
        Me.m_menuClearAllTypes.Index = 4
        Me.m_menuClearAllTypes.Text = "&Types"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 5
        Me.MenuItem13.Text = "-"
        '
        'm_menuClearAllStats
        '
        Me.m_menuClearAllStats.Index = 6
        Me.m_menuClearAllStats.Text = "Statisti&cs"
        '
        'CAdvMonsters
        '
        Me.ContextMenu = Me.m_contextMenu
        Me.Controls.Add(Me.m_groupBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CAdvMonsters"
        Me.Size = New System.Drawing.Size(472, 204)
        Me.m_groupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
