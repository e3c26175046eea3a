Option Explicit On
Option Strict On

Partial Class CAbout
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

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   Friend WithEvents m_static5 As System.Windows.Forms.Label
   Friend WithEvents m_link As System.Windows.Forms.LinkLabel
   Friend WithEvents m_static4 As System.Windows.Forms.Label
   Friend WithEvents m_version As System.Windows.Forms.Label
   Friend WithEvents m_static3 As System.Windows.Forms.Label
   Friend WithEvents m_static2 As System.Windows.Forms.Label
   Friend WithEvents m_static1 As System.Windows.Forms.Label
   Friend WithEvents m_ok As System.Windows.Forms.Button
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CAbout))
      Me.m_static5 = New System.Windows.Forms.Label
      Me.m_link = New System.Windows.Forms.LinkLabel
      Me.m_static4 = New System.Windows.Forms.Label
      Me.m_static3 = New System.Windows.Forms.Label
      Me.m_version = New System.Windows.Forms.Label
      Me.m_static2 = New System.Windows.Forms.Label
      Me.m_static1 = New System.Windows.Forms.Label
      Me.m_ok = New System.Windows.Forms.Button
      Me.m_static6 = New System.Windows.Forms.Label
      Me.SuspendLayout()
      '
      'm_static5
      '
      Me.m_static5.BackColor = System.Drawing.Color.Transparent
      Me.m_static5.Location = New System.Drawing.Point(152, 116)
      Me.m_static5.Name = "m_static5"
      Me.m_static5.Size = New System.Drawing.Size(280, 16)
      Me.m_static5.TabIndex = 16
      Me.m_static5.Text = "Portions Copyright ©2003-2004 Finisar Corporation"
      '
      'm_link
      '
      Me.m_link.BackColor = System.Drawing.Color.Transparent
      Me.m_link.Location = New System.Drawing.Point(152, 172)
      Me.m_link.Name = "m_link"
      Me.m_link.Size = New System.Drawing.Size(172, 16)
      Me.m_link.TabIndex = 15
      Me.m_link.TabStop = True
      Me.m_link.Text = "http://www.zalreno.net"
      '
      'm_static4
      '
      Me.m_static4.BackColor = System.Drawing.Color.Transparent
      Me.m_static4.Location = New System.Drawing.Point(152, 90)
      Me.m_static4.Name = "m_static4"
      Me.m_static4.Size = New System.Drawing.Size(280, 16)
      Me.m_static4.TabIndex = 14
      Me.m_static4.Text = "All Rights Reserved."
      '
      'm_static3
      '
      Me.m_static3.BackColor = System.Drawing.Color.Transparent
      Me.m_static3.Location = New System.Drawing.Point(152, 74)
      Me.m_static3.Name = "m_static3"
      Me.m_static3.Size = New System.Drawing.Size(280, 16)
      Me.m_static3.TabIndex = 13
      Me.m_static3.Text = "Copyright ©2004-2005 Brinonex Group / ralneRia"
      '
      'm_version
      '
      Me.m_version.BackColor = System.Drawing.Color.Transparent
      Me.m_version.Location = New System.Drawing.Point(152, 51)
      Me.m_version.Name = "m_version"
      Me.m_version.Size = New System.Drawing.Size(280, 16)
      Me.m_version.TabIndex = 12
      Me.m_version.Text = "Version 0.0.0.0"
      '
      'm_static2
      '
      Me.m_static2.BackColor = System.Drawing.Color.Transparent
      Me.m_static2.Location = New System.Drawing.Point(152, 28)
      Me.m_static2.Name = "m_static2"
      Me.m_static2.Size = New System.Drawing.Size(280, 16)
      Me.m_static2.TabIndex = 11
      Me.m_static2.Text = "Rulings Online Networked Information Node"
      '
      'm_static1
      '
      Me.m_static1.BackColor = System.Drawing.Color.Transparent
      Me.m_static1.Location = New System.Drawing.Point(152, 12)
      Me.m_static1.Name = "m_static1"
      Me.m_static1.Size = New System.Drawing.Size(280, 16)
      Me.m_static1.TabIndex = 10
      Me.m_static1.Text = "RONIN™"
      '
      'm_ok
      '
      Me.m_ok.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.m_ok.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.m_ok.Location = New System.Drawing.Point(352, 168)
      Me.m_ok.Name = "m_ok"
      Me.m_ok.TabIndex = 9
      Me.m_ok.Text = "OK"
      '
      'm_static6
      '
      Me.m_static6.BackColor = System.Drawing.Color.Transparent
      Me.m_static6.Location = New System.Drawing.Point(152, 132)
      Me.m_static6.Name = "m_static6"
      Me.m_static6.Size = New System.Drawing.Size(280, 16)
      Me.m_static6.TabIndex = 17
      Me.m_static6.Text = "RONIN is a Trademark of Brinonex Group"
      '
      'CAbout
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
      Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
      Me.ClientSize = New System.Drawing.Size(438, 201)
      Me.Controls.Add(Me.m_static6)
      Me.Controls.Add(Me.m_static5)
      Me.Controls.Add(Me.m_link)
      Me.Controls.Add(Me.m_static4)
      Me.Controls.Add(Me.m_static3)
      Me.Controls.Add(Me.m_version)
      Me.Controls.Add(Me.m_static2)
      Me.Controls.Add(Me.m_static1)
      Me.Controls.Add(Me.m_ok)
      Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "CAbout"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "About RONIN"
      Me.ResumeLayout(False)

   End Sub

#End Region

   Friend WithEvents m_static6 As System.Windows.Forms.Label
End Class
