Partial Class CAdvStats
	Inherits ZalreNo.Application.Controls.TransparentUserControl

	'UserControl overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents m_level As ZalreNo.Application.Controls.NoBeepTextBox
	Friend WithEvents m_opLevel As System.Windows.Forms.ComboBox
	Friend WithEvents m_defense As ZalreNo.Application.Controls.NoBeepTextBox
	Friend WithEvents m_opDefense As System.Windows.Forms.ComboBox
	Friend WithEvents m_static2 As System.Windows.Forms.Label
	Friend WithEvents m_opAttack As System.Windows.Forms.ComboBox
	Friend WithEvents m_static1 As System.Windows.Forms.Label
	Friend WithEvents m_static3 As System.Windows.Forms.Label
	Friend WithEvents m_attack As ZalreNo.Application.Controls.NoBeepTextBox
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.m_static1 = New System.Windows.Forms.Label
		Me.m_level = New ZalreNo.Application.Controls.NoBeepTextBox
		Me.m_opLevel = New System.Windows.Forms.ComboBox
		Me.m_static3 = New System.Windows.Forms.Label
		Me.m_defense = New ZalreNo.Application.Controls.NoBeepTextBox
		Me.m_opDefense = New System.Windows.Forms.ComboBox
		Me.m_static2 = New System.Windows.Forms.Label
		Me.m_attack = New ZalreNo.Application.Controls.NoBeepTextBox
		Me.m_opAttack = New System.Windows.Forms.ComboBox
		Me.SuspendLayout()
		'
		'm_static1
		'
		Me.m_static1.Location = New System.Drawing.Point(0, 8)
		Me.m_static1.Name = "m_static1"
		Me.m_static1.Size = New System.Drawing.Size(36, 16)
		Me.m_static1.TabIndex = 47
		Me.m_static1.Text = "Level"
		Me.m_static1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'm_level
		'
		Me.m_level.Location = New System.Drawing.Point(84, 4)
		Me.m_level.MaxLength = 2
		Me.m_level.Name = "m_level"
		Me.m_level.Size = New System.Drawing.Size(20, 21)
		Me.m_level.TabIndex = 46
		Me.m_level.Text = ""
		'
		'm_opLevel
		'
		Me.m_opLevel.Location = New System.Drawing.Point(40, 4)
		Me.m_opLevel.Name = "m_opLevel"
		Me.m_opLevel.Size = New System.Drawing.Size(40, 21)
		Me.m_opLevel.TabIndex = 45
		Me.m_opLevel.Text = "="
		'
		'm_static3
		'
		Me.m_static3.Location = New System.Drawing.Point(232, 8)
		Me.m_static3.Name = "m_static3"
		Me.m_static3.Size = New System.Drawing.Size(28, 16)
		Me.m_static3.TabIndex = 44
		Me.m_static3.Text = "DEF"
		Me.m_static3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'm_defense
		'
		Me.m_defense.Location = New System.Drawing.Point(308, 4)
		Me.m_defense.MaxLength = 4
		Me.m_defense.Name = "m_defense"
		Me.m_defense.Size = New System.Drawing.Size(36, 21)
		Me.m_defense.TabIndex = 43
		Me.m_defense.Text = ""
		'
		'm_opDefense
		'
		Me.m_opDefense.Location = New System.Drawing.Point(264, 4)
		Me.m_opDefense.Name = "m_opDefense"
		Me.m_opDefense.Size = New System.Drawing.Size(40, 21)
		Me.m_opDefense.TabIndex = 42
		Me.m_opDefense.Text = "="
		'
		'm_static2
		'
		Me.m_static2.Location = New System.Drawing.Point(112, 8)
		Me.m_static2.Name = "m_static2"
		Me.m_static2.Size = New System.Drawing.Size(28, 16)
		Me.m_static2.TabIndex = 41
		Me.m_static2.Text = "ATK"
		Me.m_static2.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'm_attack
		'
		Me.m_attack.Location = New System.Drawing.Point(188, 4)
		Me.m_attack.MaxLength = 4
		Me.m_attack.Name = "m_attack"
		Me.m_attack.Size = New System.Drawing.Size(36, 21)
		Me.m_attack.TabIndex = 40
		Me.m_attack.Text = ""
		'
		'm_opAttack
		'
		Me.m_opAttack.Location = New System.Drawing.Point(144, 4)
		Me.m_opAttack.Name = "m_opAttack"
		Me.m_opAttack.Size = New System.Drawing.Size(40, 21)
		Me.m_opAttack.TabIndex = 39
		Me.m_opAttack.Text = "="
		'
		'CAdvStats
		'
		Me.Controls.Add(Me.m_static1)
		Me.Controls.Add(Me.m_level)
		Me.Controls.Add(Me.m_opLevel)
		Me.Controls.Add(Me.m_static3)
		Me.Controls.Add(Me.m_defense)
		Me.Controls.Add(Me.m_opDefense)
		Me.Controls.Add(Me.m_static2)
		Me.Controls.Add(Me.m_attack)
		Me.Controls.Add(Me.m_opAttack)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Name = "CAdvStats"
		Me.Size = New System.Drawing.Size(348, 32)
		Me.ResumeLayout(False)

	End Sub

End Class
