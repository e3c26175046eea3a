Imports ZalreNo.Application.Controls


Partial Class CCardFinder
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

	Friend WithEvents m_background As GradientPanel
	Friend WithEvents m_close As System.Windows.Forms.Button
	Friend WithEvents m_optionsSync As System.Windows.Forms.MenuItem
	Friend WithEvents m_mainMenu As System.Windows.Forms.MainMenu
	Friend WithEvents m_menuOptions As System.Windows.Forms.MenuItem
	Friend WithEvents m_optionsTopMost As System.Windows.Forms.MenuItem
	Friend WithEvents m_writeIn As ZalreNo.Application.Controls.AutoCompleteTextBox
	Friend WithEvents m_treeView As ZalreNo.Application.Controls.ReadOnlyTreeView
	Friend WithEvents m_optionsSep1 As System.Windows.Forms.MenuItem
	Friend WithEvents m_name As TextBlock
	Friend WithEvents m_static As Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.m_background = New ZalreNo.Application.Controls.GradientPanel()
		Me.m_writeIn = New ZalreNo.Application.Controls.AutoCompleteTextBox()
		Me.m_name = New ZalreNo.Application.Controls.TextBlock()
		Me.m_treeView = New ZalreNo.Application.Controls.ReadOnlyTreeView()
		Me.m_close = New System.Windows.Forms.Button()
		Me.m_static = New System.Windows.Forms.Label()
		Me.m_mainMenu = New System.Windows.Forms.MainMenu()
		Me.m_menuOptions = New System.Windows.Forms.MenuItem()
		Me.m_optionsSync = New System.Windows.Forms.MenuItem()
		Me.m_optionsSep1 = New System.Windows.Forms.MenuItem()
		Me.m_optionsTopMost = New System.Windows.Forms.MenuItem()
		Me.m_background.SuspendLayout()
		Me.SuspendLayout()
		'
		'm_background
		'
		Me.m_background.Controls.Add(Me.m_writeIn)
		Me.m_background.Controls.Add(Me.m_name)
		Me.m_background.Controls.Add(Me.m_treeView)
		Me.m_background.Controls.Add(Me.m_close)
		Me.m_background.Controls.Add(Me.m_static)
		Me.m_background.Dock = System.Windows.Forms.DockStyle.Fill
		Me.m_background.EndColor = System.Drawing.SystemColors.Window
		Me.m_background.Location = New System.Drawing.Point(0, 0)
		Me.m_background.Name = "m_background"
		Me.m_background.Size = New System.Drawing.Size(344, 302)
		Me.m_background.StartColor = System.Drawing.SystemColors.Control
		Me.m_background.Style = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
		Me.m_background.TabIndex = 0
		'
		'm_writeIn
		'
		Me.m_writeIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_writeIn.CausesValidation = False
		Me.m_writeIn.Location = New System.Drawing.Point(40, 8)
		Me.m_writeIn.Name = "m_writeIn"
		Me.m_writeIn.Size = New System.Drawing.Size(296, 21)
		Me.m_writeIn.TabIndex = 1
		Me.m_writeIn.Text = ""
		'
		'm_name
		'
		Me.m_name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_name.BackColor = System.Drawing.Color.Transparent
		Me.m_name.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_name.Location = New System.Drawing.Point(8, 44)
		Me.m_name.Multiline = False
		Me.m_name.Name = "m_name"
		Me.m_name.Size = New System.Drawing.Size(328, 18)
		Me.m_name.TabIndex = 3
		Me.m_name.Text = "<no selection>"
		'
		'm_treeView
		'
		Me.m_treeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.m_treeView.ImageIndex = -1
		Me.m_treeView.Location = New System.Drawing.Point(8, 66)
		Me.m_treeView.Name = "m_treeView"
		Me.m_treeView.ReadOnly = True
		Me.m_treeView.SelectedImageIndex = -1
		Me.m_treeView.ShowPlusMinus = False
		Me.m_treeView.ShowRootLines = False
		Me.m_treeView.Size = New System.Drawing.Size(328, 203)
		Me.m_treeView.Sorted = True
		Me.m_treeView.TabIndex = 2
		'
		'm_close
		'
		Me.m_close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.m_close.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.m_close.Location = New System.Drawing.Point(262, 274)
		Me.m_close.Name = "m_close"
		Me.m_close.TabIndex = 0
		Me.m_close.Text = "Close"
		'
		'm_static
		'
		Me.m_static.BackColor = System.Drawing.Color.Transparent
		Me.m_static.Location = New System.Drawing.Point(8, 12)
		Me.m_static.Name = "m_static"
		Me.m_static.Size = New System.Drawing.Size(36, 16)
		Me.m_static.TabIndex = 4
		Me.m_static.Text = "Find:"
		'
		'm_mainMenu
		'
		Me.m_mainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_menuOptions})
		'
		'm_menuOptions
		'
		Me.m_menuOptions.Index = 0
		Me.m_menuOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_optionsSync, Me.m_optionsSep1, Me.m_optionsTopMost})
		Me.m_menuOptions.Text = "&Options"
		'
		'm_optionsSync
		'
		Me.m_optionsSync.Index = 0
		Me.m_optionsSync.Text = "&Synchronize with RONIN"
		'
		'm_optionsSep1
		'
		Me.m_optionsSep1.Index = 1
		Me.m_optionsSep1.Text = "-"
		'
		'm_optionsTopMost
		'
		Me.m_optionsTopMost.Index = 2
		Me.m_optionsTopMost.Text = "&Always on Top"
		'
		'CCardFinder
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.ClientSize = New System.Drawing.Size(344, 302)
		Me.Controls.Add(Me.m_background)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MaximizeBox = False
		Me.Menu = Me.m_mainMenu
		Me.MinimumSize = New System.Drawing.Size(150, 175)
		Me.Name = "CCardFinder"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Card Finder"
		Me.m_background.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
