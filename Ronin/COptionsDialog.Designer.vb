Partial Class COptionsDialog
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

    Friend WithEvents m_close As System.Windows.Forms.Button
    Friend WithEvents m_background As ZalreNo.Application.Controls.GradientPanel
    Friend WithEvents m_tabs As System.Windows.Forms.TabControl
    Friend WithEvents m_tabInternet As System.Windows.Forms.TabPage
    Friend WithEvents m_proxyGroup As System.Windows.Forms.GroupBox
    Friend WithEvents m_proxyModeNone As System.Windows.Forms.RadioButton
    Friend WithEvents m_proxyModeIE As System.Windows.Forms.RadioButton
    Friend WithEvents m_proxyModeManual As System.Windows.Forms.RadioButton
    Friend WithEvents m_proxyHost As System.Windows.Forms.TextBox
    Friend WithEvents m_proxyPort As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents m_proxyPortLabel As System.Windows.Forms.Label
    Friend WithEvents m_proxyHostLabel As System.Windows.Forms.Label
    Friend WithEvents m_proxyUser As System.Windows.Forms.TextBox
    Friend WithEvents m_proxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents m_proxyAuthRequired As System.Windows.Forms.CheckBox
    Friend WithEvents m_proxyUserNameLabel As System.Windows.Forms.Label
    Friend WithEvents m_proxyPasswordLabel As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(COptionsDialog))
        Me.m_background = New ZalreNo.Application.Controls.GradientPanel
        Me.m_close = New System.Windows.Forms.Button
        Me.m_tabs = New System.Windows.Forms.TabControl
        Me.m_tabInternet = New System.Windows.Forms.TabPage
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.m_proxyGroup = New System.Windows.Forms.GroupBox
        Me.m_proxyPasswordLabel = New System.Windows.Forms.Label
        Me.m_proxyUserNameLabel = New System.Windows.Forms.Label
        Me.m_proxyAuthRequired = New System.Windows.Forms.CheckBox
        Me.m_proxyPassword = New System.Windows.Forms.TextBox
        Me.m_proxyUser = New System.Windows.Forms.TextBox
        Me.m_proxyPortLabel = New System.Windows.Forms.Label
        Me.m_proxyHostLabel = New System.Windows.Forms.Label
        Me.m_proxyPort = New System.Windows.Forms.TextBox
        Me.m_proxyHost = New System.Windows.Forms.TextBox
        Me.m_proxyModeManual = New System.Windows.Forms.RadioButton
        Me.m_proxyModeIE = New System.Windows.Forms.RadioButton
        Me.m_proxyModeNone = New System.Windows.Forms.RadioButton
        Me.m_background.SuspendLayout()
        Me.m_tabs.SuspendLayout()
        Me.m_tabInternet.SuspendLayout()
        Me.m_proxyGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_background
        '
        Me.m_background.Controls.Add(Me.m_close)
        Me.m_background.Controls.Add(Me.m_tabs)
        Me.m_background.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_background.EndColor = System.Drawing.SystemColors.Window
        Me.m_background.Location = New System.Drawing.Point(0, 0)
        Me.m_background.Name = "m_background"
        Me.m_background.Size = New System.Drawing.Size(414, 261)
        Me.m_background.StartColor = System.Drawing.SystemColors.Control
        Me.m_background.Style = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.m_background.TabIndex = 0
        '
        'm_close
        '
        Me.m_close.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.m_close.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_close.Location = New System.Drawing.Point(332, 232)
        Me.m_close.Name = "m_close"
        Me.m_close.TabIndex = 5
        Me.m_close.Text = "Close"
        '
        'm_tabs
        '
        Me.m_tabs.Controls.Add(Me.m_tabInternet)
        Me.m_tabs.Location = New System.Drawing.Point(8, 8)
        Me.m_tabs.Name = "m_tabs"
        Me.m_tabs.SelectedIndex = 0
        Me.m_tabs.Size = New System.Drawing.Size(400, 220)
        Me.m_tabs.TabIndex = 0
        '
        'm_tabInternet
        '
        Me.m_tabInternet.BackColor = System.Drawing.SystemColors.Window
        Me.m_tabInternet.Controls.Add(Me.PictureBox1)
        Me.m_tabInternet.Controls.Add(Me.m_proxyGroup)
        Me.m_tabInternet.Location = New System.Drawing.Point(4, 22)
        Me.m_tabInternet.Name = "m_tabInternet"
        Me.m_tabInternet.Size = New System.Drawing.Size(392, 194)
        Me.m_tabInternet.TabIndex = 0
        Me.m_tabInternet.Text = "Internet"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'm_proxyGroup
        '
        Me.m_proxyGroup.Controls.Add(Me.m_proxyPasswordLabel)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyUserNameLabel)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyAuthRequired)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyPassword)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyUser)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyPortLabel)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyHostLabel)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyPort)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyHost)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyModeManual)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyModeIE)
        Me.m_proxyGroup.Controls.Add(Me.m_proxyModeNone)
        Me.m_proxyGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_proxyGroup.Location = New System.Drawing.Point(64, 4)
        Me.m_proxyGroup.Name = "m_proxyGroup"
        Me.m_proxyGroup.Size = New System.Drawing.Size(320, 184)
        Me.m_proxyGroup.TabIndex = 0
        Me.m_proxyGroup.TabStop = False
        Me.m_proxyGroup.Text = "Proxy Server"
        '
        'm_proxyPasswordLabel
        '
        Me.m_proxyPasswordLabel.Enabled = False
        Me.m_proxyPasswordLabel.Location = New System.Drawing.Point(20, 154)
        Me.m_proxyPasswordLabel.Name = "m_proxyPasswordLabel"
        Me.m_proxyPasswordLabel.Size = New System.Drawing.Size(64, 16)
        Me.m_proxyPasswordLabel.TabIndex = 11
        Me.m_proxyPasswordLabel.Text = "Password:"
        '
        'm_proxyUserNameLabel
        '
        Me.m_proxyUserNameLabel.Enabled = False
        Me.m_proxyUserNameLabel.Location = New System.Drawing.Point(20, 130)
        Me.m_proxyUserNameLabel.Name = "m_proxyUserNameLabel"
        Me.m_proxyUserNameLabel.Size = New System.Drawing.Size(64, 16)
        Me.m_proxyUserNameLabel.TabIndex = 10
        Me.m_proxyUserNameLabel.Text = "Username:"
        '
        'm_proxyAuthRequired
        '
        Me.m_proxyAuthRequired.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_proxyAuthRequired.Location = New System.Drawing.Point(8, 106)
        Me.m_proxyAuthRequired.Name = "m_proxyAuthRequired"
        Me.m_proxyAuthRequired.Size = New System.Drawing.Size(304, 16)
        Me.m_proxyAuthRequired.TabIndex = 9
        Me.m_proxyAuthRequired.Text = "Enable Proxy Server authentication"
        '
        'm_proxyPassword
        '
        Me.m_proxyPassword.Enabled = False
        Me.m_proxyPassword.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.m_proxyPassword.Location = New System.Drawing.Point(88, 152)
        Me.m_proxyPassword.MaxLength = 512
        Me.m_proxyPassword.Name = "m_proxyPassword"
        Me.m_proxyPassword.Size = New System.Drawing.Size(224, 20)
        Me.m_proxyPassword.TabIndex = 8
        Me.m_proxyPassword.Text = ""
        '
        'm_proxyUser
        '
        Me.m_proxyUser.Enabled = False
        Me.m_proxyUser.Location = New System.Drawing.Point(88, 128)
        Me.m_proxyUser.MaxLength = 512
        Me.m_proxyUser.Name = "m_proxyUser"
        Me.m_proxyUser.Size = New System.Drawing.Size(224, 21)
        Me.m_proxyUser.TabIndex = 7
        Me.m_proxyUser.Text = ""
        '
        'm_proxyPortLabel
        '
        Me.m_proxyPortLabel.Enabled = False
        Me.m_proxyPortLabel.Location = New System.Drawing.Point(236, 82)
        Me.m_proxyPortLabel.Name = "m_proxyPortLabel"
        Me.m_proxyPortLabel.Size = New System.Drawing.Size(32, 16)
        Me.m_proxyPortLabel.TabIndex = 6
        Me.m_proxyPortLabel.Text = "Port:"
        Me.m_proxyPortLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'm_proxyHostLabel
        '
        Me.m_proxyHostLabel.Enabled = False
        Me.m_proxyHostLabel.Location = New System.Drawing.Point(20, 82)
        Me.m_proxyHostLabel.Name = "m_proxyHostLabel"
        Me.m_proxyHostLabel.Size = New System.Drawing.Size(44, 16)
        Me.m_proxyHostLabel.TabIndex = 5
        Me.m_proxyHostLabel.Text = "Server:"
        Me.m_proxyHostLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'm_proxyPort
        '
        Me.m_proxyPort.Enabled = False
        Me.m_proxyPort.Location = New System.Drawing.Point(272, 80)
        Me.m_proxyPort.MaxLength = 5
        Me.m_proxyPort.Name = "m_proxyPort"
        Me.m_proxyPort.Size = New System.Drawing.Size(36, 21)
        Me.m_proxyPort.TabIndex = 4
        Me.m_proxyPort.Text = ""
        Me.m_proxyPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'm_proxyHost
        '
        Me.m_proxyHost.Enabled = False
        Me.m_proxyHost.Location = New System.Drawing.Point(68, 80)
        Me.m_proxyHost.Name = "m_proxyHost"
        Me.m_proxyHost.Size = New System.Drawing.Size(164, 21)
        Me.m_proxyHost.TabIndex = 3
        Me.m_proxyHost.Text = ""
        '
        'm_proxyModeManual
        '
        Me.m_proxyModeManual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_proxyModeManual.Location = New System.Drawing.Point(8, 60)
        Me.m_proxyModeManual.Name = "m_proxyModeManual"
        Me.m_proxyModeManual.Size = New System.Drawing.Size(304, 16)
        Me.m_proxyModeManual.TabIndex = 2
        Me.m_proxyModeManual.Text = "Use custom Proxy Server settings:"
        '
        'm_proxyModeIE
        '
        Me.m_proxyModeIE.Checked = True
        Me.m_proxyModeIE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_proxyModeIE.Location = New System.Drawing.Point(8, 40)
        Me.m_proxyModeIE.Name = "m_proxyModeIE"
        Me.m_proxyModeIE.Size = New System.Drawing.Size(304, 16)
        Me.m_proxyModeIE.TabIndex = 1
        Me.m_proxyModeIE.TabStop = True
        Me.m_proxyModeIE.Text = "Use the Proxy Server settings from Internet Explorer"
        '
        'm_proxyModeNone
        '
        Me.m_proxyModeNone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_proxyModeNone.Location = New System.Drawing.Point(8, 20)
        Me.m_proxyModeNone.Name = "m_proxyModeNone"
        Me.m_proxyModeNone.Size = New System.Drawing.Size(304, 16)
        Me.m_proxyModeNone.TabIndex = 0
        Me.m_proxyModeNone.Text = "Do not use a Proxy Server to access the Internet"
        '
        'COptionsDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(414, 261)
        Me.Controls.Add(Me.m_background)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "COptionsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.m_background.ResumeLayout(False)
        Me.m_tabs.ResumeLayout(False)
        Me.m_tabInternet.ResumeLayout(False)
        Me.m_proxyGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
