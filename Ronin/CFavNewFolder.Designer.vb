Partial Class CFavNewFolder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents m_ok As System.Windows.Forms.Button
    Friend WithEvents m_cancel As System.Windows.Forms.Button
    Friend WithEvents m_static1 As System.Windows.Forms.Label
    Friend WithEvents m_folderName As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CFavNewFolder))
        Me.m_ok = New System.Windows.Forms.Button
        Me.m_cancel = New System.Windows.Forms.Button
        Me.m_static1 = New System.Windows.Forms.Label
        Me.m_folderName = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'm_ok
        '
        Me.m_ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.m_ok.Enabled = False
        Me.m_ok.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_ok.Location = New System.Drawing.Point(244, 56)
        Me.m_ok.Name = "m_ok"
        Me.m_ok.TabIndex = 1
        Me.m_ok.Text = "OK"
        '
        'm_cancel
        '
        Me.m_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.m_cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_cancel.Location = New System.Drawing.Point(324, 56)
        Me.m_cancel.Name = "m_cancel"
        Me.m_cancel.TabIndex = 2
        Me.m_cancel.Text = "Cancel"
        '
        'm_static1
        '
        Me.m_static1.Location = New System.Drawing.Point(8, 8)
        Me.m_static1.Name = "m_static1"
        Me.m_static1.Size = New System.Drawing.Size(284, 16)
        Me.m_static1.TabIndex = 2
        Me.m_static1.Text = "Enter the name for the new Favorites folder:"
        '
        'm_folderName
        '
        Me.m_folderName.Location = New System.Drawing.Point(8, 28)
        Me.m_folderName.MaxLength = 255
        Me.m_folderName.Name = "m_folderName"
        Me.m_folderName.Size = New System.Drawing.Size(392, 21)
        Me.m_folderName.TabIndex = 0
        Me.m_folderName.Text = ""
        '
        'CFavNewFolder
        '
        Me.AcceptButton = Me.m_ok
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.m_cancel
        Me.ClientSize = New System.Drawing.Size(406, 85)
        Me.Controls.Add(Me.m_folderName)
        Me.Controls.Add(Me.m_static1)
        Me.Controls.Add(Me.m_cancel)
        Me.Controls.Add(Me.m_ok)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CFavNewFolder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Favorites Folder"
        Me.ResumeLayout(False)

    End Sub

End Class
