Partial Class CAdvTraps
    Inherits ZalreNo.Application.Controls.TransparentUserControl

    Friend WithEvents m_groupBox As ZalreNo.Application.Controls.CheckGroupBox
    Friend WithEvents m_normal As Ronin.CAdvCheckBox
    Friend WithEvents m_continuous As Ronin.CAdvCheckBox
    Friend WithEvents m_counter As Ronin.CAdvCheckBox
    Friend WithEvents m_contextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents m_menuSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents m_menuClearAll As System.Windows.Forms.MenuItem
    Private components As System.ComponentModel.IContainer

#Region "Dispose"

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If (disposing) Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

#End Region

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.m_groupBox = New ZalreNo.Application.Controls.CheckGroupBox()
        Me.m_counter = New Ronin.CAdvCheckBox()
        Me.m_continuous = New Ronin.CAdvCheckBox()
        Me.m_normal = New Ronin.CAdvCheckBox()
        Me.m_contextMenu = New System.Windows.Forms.ContextMenu()
        Me.m_menuSelectAll = New System.Windows.Forms.MenuItem()
        Me.m_menuClearAll = New System.Windows.Forms.MenuItem()
        Me.m_groupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_groupBox
        '
        Me.m_groupBox.BackColor = System.Drawing.SystemColors.Window
        Me.m_groupBox.Checked = True
        Me.m_groupBox.Controls.Add(Me.m_counter)
        Me.m_groupBox.Controls.Add(Me.m_continuous)
        Me.m_groupBox.Controls.Add(Me.m_normal)
        Me.m_groupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_groupBox.Location = New System.Drawing.Point(0, 0)
        Me.m_groupBox.Name = "m_groupBox"
        Me.m_groupBox.Size = New System.Drawing.Size(140, 136)
        Me.m_groupBox.TabIndex = 0
        Me.m_groupBox.Text = "Trap Cards"
        '
        'm_counter
        '
        Me.m_counter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_counter.Location = New System.Drawing.Point(12, 56)
        Me.m_counter.Name = "m_counter"
        Me.m_counter.Size = New System.Drawing.Size(80, 16)
        Me.m_counter.TabIndex = 3
        Me.m_counter.Text = "Counter"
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
        'CAdvTraps
        '
        Me.ContextMenu = Me.m_contextMenu
        Me.Controls.Add(Me.m_groupBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CAdvTraps"
        Me.Size = New System.Drawing.Size(140, 136)
        Me.m_groupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
