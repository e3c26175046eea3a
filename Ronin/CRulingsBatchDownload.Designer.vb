Partial Class CRulingsBatchDownload

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	' *** UI MEMBERS *** '

	Friend WithEvents m_oneShot As System.Windows.Forms.Timer
	Friend WithEvents m_background As ZalreNo.Application.Controls.GradientPanel

	Friend WithEvents m_logo As System.Windows.Forms.PictureBox
	Friend WithEvents m_cardName As System.Windows.Forms.Label
	Friend WithEvents m_static As System.Windows.Forms.Label
	Friend WithEvents m_progress As System.Windows.Forms.ProgressBar
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CRulingsBatchDownload))
		Me.m_oneShot = New System.Windows.Forms.Timer(Me.components)
		Me.m_background = New ZalreNo.Application.Controls.GradientPanel
		Me.m_logo = New System.Windows.Forms.PictureBox
		Me.m_cardName = New System.Windows.Forms.Label
		Me.m_static = New System.Windows.Forms.Label
		Me.m_progress = New System.Windows.Forms.ProgressBar
		Me.m_background.SuspendLayout()
		Me.SuspendLayout()
		'
		'm_oneShot
		'
		'
		'm_background
		'
		Me.m_background.Controls.Add(Me.m_logo)
		Me.m_background.Controls.Add(Me.m_cardName)
		Me.m_background.Controls.Add(Me.m_static)
		Me.m_background.Controls.Add(Me.m_progress)
		Me.m_background.Dock = System.Windows.Forms.DockStyle.Fill
		Me.m_background.EndColor = System.Drawing.SystemColors.Window
		Me.m_background.Location = New System.Drawing.Point(0, 0)
		Me.m_background.Name = "m_background"
		Me.m_background.Size = New System.Drawing.Size(358, 89)
		Me.m_background.StartColor = System.Drawing.SystemColors.Control
		Me.m_background.Style = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
		Me.m_background.TabIndex = 0
		'
		'm_logo
		'
		Me.m_logo.BackColor = System.Drawing.Color.Transparent
		Me.m_logo.Image = CType(resources.GetObject("m_logo.Image"), System.Drawing.Image)
		Me.m_logo.Location = New System.Drawing.Point(8, 8)
		Me.m_logo.Name = "m_logo"
		Me.m_logo.Size = New System.Drawing.Size(32, 32)
		Me.m_logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.m_logo.TabIndex = 7
		Me.m_logo.TabStop = False
		'
		'm_cardName
		'
		Me.m_cardName.BackColor = System.Drawing.Color.Transparent
		Me.m_cardName.Location = New System.Drawing.Point(17, 48)
		Me.m_cardName.Name = "m_cardName"
		Me.m_cardName.Size = New System.Drawing.Size(324, 16)
		Me.m_cardName.TabIndex = 6
		'
		'm_static
		'
		Me.m_static.BackColor = System.Drawing.Color.Transparent
		Me.m_static.Location = New System.Drawing.Point(48, 16)
		Me.m_static.Name = "m_static"
		Me.m_static.Size = New System.Drawing.Size(284, 16)
		Me.m_static.TabIndex = 5
		Me.m_static.Text = "Please wait while the rulings data is downloaded..."
		'
		'm_progress
		'
		Me.m_progress.Location = New System.Drawing.Point(17, 64)
		Me.m_progress.Name = "m_progress"
		Me.m_progress.Size = New System.Drawing.Size(324, 16)
		Me.m_progress.TabIndex = 4
		'
		'CRulingsBatchDownload
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.ClientSize = New System.Drawing.Size(358, 89)
		Me.ControlBox = False
		Me.Controls.Add(Me.m_background)
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "CRulingsBatchDownload"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Downloading Rulings"
		Me.m_background.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
