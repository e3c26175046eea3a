Partial Class CAdvancedOptions
    Inherits ZalreNo.Application.Controls.TransparentUserControl

    'UserControl1 overrides dispose to clean up the component list.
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
    Friend WithEvents m_backPanel As System.Windows.Forms.Panel
    Friend WithEvents m_spells As CAdvSpells
    Friend WithEvents m_traps As CAdvTraps
    Friend WithEvents m_nameContains As ZalreNo.Application.Controls.NoBeepTextBox
    Friend WithEvents m_reset As System.Windows.Forms.Button
    Friend WithEvents m_autoApply As System.Windows.Forms.CheckBox
    Friend WithEvents m_static2 As System.Windows.Forms.Label
    Friend WithEvents m_apply As System.Windows.Forms.Button
    Friend WithEvents m_static1 As System.Windows.Forms.Label
    Friend WithEvents m_textContains As ZalreNo.Application.Controls.NoBeepTextBox
    Friend WithEvents m_monsters As CAdvMonsters
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.m_backPanel = New System.Windows.Forms.Panel
        Me.m_reset = New System.Windows.Forms.Button
        Me.m_autoApply = New System.Windows.Forms.CheckBox
        Me.m_apply = New System.Windows.Forms.Button
        Me.m_static2 = New System.Windows.Forms.Label
        Me.m_textContains = New ZalreNo.Application.Controls.NoBeepTextBox
        Me.m_static1 = New System.Windows.Forms.Label
        Me.m_nameContains = New ZalreNo.Application.Controls.NoBeepTextBox
        Me.m_monsters = New Ronin.CAdvMonsters
        Me.m_spells = New Ronin.CAdvSpells
        Me.m_traps = New Ronin.CAdvTraps
        Me.m_backPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_backPanel
        '
        Me.m_backPanel.BackColor = System.Drawing.SystemColors.Window
        Me.m_backPanel.Controls.Add(Me.m_reset)
        Me.m_backPanel.Controls.Add(Me.m_autoApply)
        Me.m_backPanel.Controls.Add(Me.m_apply)
        Me.m_backPanel.Controls.Add(Me.m_static2)
        Me.m_backPanel.Controls.Add(Me.m_textContains)
        Me.m_backPanel.Controls.Add(Me.m_static1)
        Me.m_backPanel.Controls.Add(Me.m_nameContains)
        Me.m_backPanel.Controls.Add(Me.m_monsters)
        Me.m_backPanel.Controls.Add(Me.m_spells)
        Me.m_backPanel.Controls.Add(Me.m_traps)
        Me.m_backPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_backPanel.Location = New System.Drawing.Point(0, 0)
        Me.m_backPanel.Name = "m_backPanel"
        Me.m_backPanel.Size = New System.Drawing.Size(580, 212)
        Me.m_backPanel.TabIndex = 0
        '
        'm_reset
        '
        Me.m_reset.BackColor = System.Drawing.SystemColors.Control
        Me.m_reset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_reset.Location = New System.Drawing.Point(516, 182)
        Me.m_reset.Name = "m_reset"
        Me.m_reset.Size = New System.Drawing.Size(56, 23)
        Me.m_reset.TabIndex = 10
        Me.m_reset.Text = "Reset"
        '
        'm_autoApply
        '
        Me.m_autoApply.Checked = True
        Me.m_autoApply.CheckState = System.Windows.Forms.CheckState.Checked
        Me.m_autoApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_autoApply.Location = New System.Drawing.Point(376, 186)
        Me.m_autoApply.Name = "m_autoApply"
        Me.m_autoApply.Size = New System.Drawing.Size(76, 16)
        Me.m_autoApply.TabIndex = 9
        Me.m_autoApply.Text = "Auto-Apply"
        '
        'm_apply
        '
        Me.m_apply.BackColor = System.Drawing.SystemColors.Control
        Me.m_apply.Enabled = False
        Me.m_apply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_apply.Location = New System.Drawing.Point(456, 182)
        Me.m_apply.Name = "m_apply"
        Me.m_apply.Size = New System.Drawing.Size(56, 23)
        Me.m_apply.TabIndex = 8
        Me.m_apply.Text = "Apply"
        '
        'm_static2
        '
        Me.m_static2.Location = New System.Drawing.Point(296, 8)
        Me.m_static2.Name = "m_static2"
        Me.m_static2.Size = New System.Drawing.Size(76, 16)
        Me.m_static2.TabIndex = 7
        Me.m_static2.Text = "Text Contains"
        '
        'm_textContains
        '
        Me.m_textContains.Location = New System.Drawing.Point(372, 4)
        Me.m_textContains.Name = "m_textContains"
        Me.m_textContains.Size = New System.Drawing.Size(200, 21)
        Me.m_textContains.TabIndex = 6
        Me.m_textContains.Text = ""
        '
        'm_static1
        '
        Me.m_static1.Location = New System.Drawing.Point(4, 8)
        Me.m_static1.Name = "m_static1"
        Me.m_static1.Size = New System.Drawing.Size(84, 16)
        Me.m_static1.TabIndex = 5
        Me.m_static1.Text = "Name Contains"
        '
        'm_nameContains
        '
        Me.m_nameContains.Location = New System.Drawing.Point(92, 4)
        Me.m_nameContains.Name = "m_nameContains"
        Me.m_nameContains.Size = New System.Drawing.Size(200, 21)
        Me.m_nameContains.TabIndex = 4
        Me.m_nameContains.Text = ""
        '
        'm_monsters
        '
        Me.m_monsters.BackColor = System.Drawing.Color.Transparent
        Me.m_monsters.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_monsters.Location = New System.Drawing.Point(8, 32)
        Me.m_monsters.Name = "m_monsters"
        Me.m_monsters.Size = New System.Drawing.Size(356, 176)
        Me.m_monsters.TabIndex = 3
        '
        'm_spells
        '
        Me.m_spells.BackColor = System.Drawing.Color.Transparent
        Me.m_spells.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_spells.Location = New System.Drawing.Point(372, 32)
        Me.m_spells.Name = "m_spells"
        Me.m_spells.Size = New System.Drawing.Size(96, 140)
        Me.m_spells.TabIndex = 1
        '
        'm_traps
        '
        Me.m_traps.BackColor = System.Drawing.Color.Transparent
        Me.m_traps.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_traps.Location = New System.Drawing.Point(476, 32)
        Me.m_traps.Name = "m_traps"
        Me.m_traps.Size = New System.Drawing.Size(96, 140)
        Me.m_traps.TabIndex = 0
        '
        'CAdvancedOptions
        '
        Me.Controls.Add(Me.m_backPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CAdvancedOptions"
        Me.Size = New System.Drawing.Size(580, 212)
        Me.m_backPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
