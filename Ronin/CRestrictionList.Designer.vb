Option Strict On
Option Explicit On 

Partial Class CRestrictionList
  Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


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

  Friend WithEvents m_background As ZalreNo.Application.Controls.GradientPanel
  Friend WithEvents m_close As System.Windows.Forms.Button
  Friend WithEvents m_tabs As System.Windows.Forms.TabControl
  Friend WithEvents m_dropDown As System.Windows.Forms.ComboBox
  Friend WithEvents m_mainMenu As System.Windows.Forms.MainMenu
  Friend WithEvents m_menuOptions As System.Windows.Forms.MenuItem
  Friend WithEvents m_optionsTopMost As System.Windows.Forms.MenuItem
  Friend WithEvents m_print As System.Windows.Forms.Button

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.m_background = New ZalreNo.Application.Controls.GradientPanel
    Me.m_print = New System.Windows.Forms.Button
    Me.m_dropDown = New System.Windows.Forms.ComboBox
    Me.m_tabs = New System.Windows.Forms.TabControl
    Me.m_close = New System.Windows.Forms.Button
    Me.m_mainMenu = New System.Windows.Forms.MainMenu
    Me.m_menuOptions = New System.Windows.Forms.MenuItem
    Me.m_optionsTopMost = New System.Windows.Forms.MenuItem
    Me.m_background.SuspendLayout()
    Me.SuspendLayout()
    '
    'm_background
    '
    Me.m_background.Controls.Add(Me.m_print)
    Me.m_background.Controls.Add(Me.m_dropDown)
    Me.m_background.Controls.Add(Me.m_tabs)
    Me.m_background.Controls.Add(Me.m_close)
    Me.m_background.Dock = System.Windows.Forms.DockStyle.Fill
    Me.m_background.EndColor = System.Drawing.SystemColors.Window
    Me.m_background.Location = New System.Drawing.Point(0, 0)
    Me.m_background.Name = "m_background"
    Me.m_background.Size = New System.Drawing.Size(380, 471)
    Me.m_background.StartColor = System.Drawing.SystemColors.Control
    Me.m_background.Style = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
    Me.m_background.TabIndex = 0
    '
    'm_print
    '
    Me.m_print.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.m_print.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.m_print.Location = New System.Drawing.Point(220, 442)
    Me.m_print.Name = "m_print"
    Me.m_print.TabIndex = 3
    Me.m_print.Text = "Print"
    '
    'm_dropDown
    '
    Me.m_dropDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.m_dropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.m_dropDown.Location = New System.Drawing.Point(8, 8)
    Me.m_dropDown.MaxDropDownItems = 64
    Me.m_dropDown.Name = "m_dropDown"
    Me.m_dropDown.Size = New System.Drawing.Size(364, 21)
    Me.m_dropDown.TabIndex = 2
    '
    'm_tabs
    '
    Me.m_tabs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.m_tabs.Location = New System.Drawing.Point(8, 36)
    Me.m_tabs.Name = "m_tabs"
    Me.m_tabs.SelectedIndex = 0
    Me.m_tabs.Size = New System.Drawing.Size(364, 400)
    Me.m_tabs.TabIndex = 1
    '
    'm_close
    '
    Me.m_close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.m_close.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.m_close.Location = New System.Drawing.Point(298, 442)
    Me.m_close.Name = "m_close"
    Me.m_close.TabIndex = 0
    Me.m_close.Text = "Close"
    '
    'm_mainMenu
    '
    Me.m_mainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_menuOptions})
    '
    'm_menuOptions
    '
    Me.m_menuOptions.Index = 0
    Me.m_menuOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_optionsTopMost})
    Me.m_menuOptions.Text = "&Options"
    '
    'm_optionsTopMost
    '
    Me.m_optionsTopMost.Index = 0
    Me.m_optionsTopMost.Text = "&Always on Top"
    '
    'CRestrictionList
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
    Me.ClientSize = New System.Drawing.Size(380, 471)
    Me.Controls.Add(Me.m_background)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MaximizeBox = False
    Me.Menu = Me.m_mainMenu
    Me.Name = "CRestrictionList"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Restriction List"
    Me.m_background.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
