Partial Class CPrintController
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents m_background As ZalreNo.Application.Controls.GradientPanel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents m_icon As System.Windows.Forms.PictureBox
    Friend WithEvents m_static As System.Windows.Forms.Label
    Friend WithEvents m_pageNumber As System.Windows.Forms.Label
    Friend WithEvents m_oneShot As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CPrintController))
        Me.m_background = New ZalreNo.Application.Controls.GradientPanel
        Me.m_pageNumber = New System.Windows.Forms.Label
        Me.m_static = New System.Windows.Forms.Label
        Me.m_icon = New System.Windows.Forms.PictureBox
        Me.m_oneShot = New System.Windows.Forms.Timer(Me.components)
        Me.m_background.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_background
        '
        Me.m_background.Controls.Add(Me.m_pageNumber)
        Me.m_background.Controls.Add(Me.m_static)
        Me.m_background.Controls.Add(Me.m_icon)
        Me.m_background.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_background.EndColor = System.Drawing.SystemColors.Window
        Me.m_background.Location = New System.Drawing.Point(0, 0)
        Me.m_background.Name = "m_background"
        Me.m_background.Size = New System.Drawing.Size(266, 64)
        Me.m_background.StartColor = System.Drawing.SystemColors.Control
        Me.m_background.Style = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.m_background.TabIndex = 0
        '
        'm_pageNumber
        '
        Me.m_pageNumber.BackColor = System.Drawing.Color.Transparent
        Me.m_pageNumber.Location = New System.Drawing.Point(64, 36)
        Me.m_pageNumber.Name = "m_pageNumber"
        Me.m_pageNumber.Size = New System.Drawing.Size(172, 16)
        Me.m_pageNumber.TabIndex = 3
        Me.m_pageNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'm_static
        '
        Me.m_static.BackColor = System.Drawing.Color.Transparent
        Me.m_static.Location = New System.Drawing.Point(44, 16)
        Me.m_static.Name = "m_static"
        Me.m_static.Size = New System.Drawing.Size(216, 16)
        Me.m_static.TabIndex = 2
        Me.m_static.Text = "Please wait while the document is printed"
        '
        'm_icon
        '
        Me.m_icon.BackColor = System.Drawing.Color.Transparent
        Me.m_icon.Image = CType(resources.GetObject("m_icon.Image"), System.Drawing.Image)
        Me.m_icon.Location = New System.Drawing.Point(8, 16)
        Me.m_icon.Name = "m_icon"
        Me.m_icon.Size = New System.Drawing.Size(32, 32)
        Me.m_icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.m_icon.TabIndex = 1
        Me.m_icon.TabStop = False
        '
        'm_oneShot
        '
        '
        'CPrintController
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(266, 64)
        Me.ControlBox = False
        Me.Controls.Add(Me.m_background)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CPrintController"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Printing"
        Me.m_background.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
