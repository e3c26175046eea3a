Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Web
Imports System.Diagnostics

Partial Class CUnhandledError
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

    Friend WithEvents m_end As System.Windows.Forms.Button
    Friend WithEvents m_icon As System.Windows.Forms.PictureBox
    Friend WithEvents m_error As System.Windows.Forms.TextBox
    Friend WithEvents m_static As System.Windows.Forms.Label
    Friend WithEvents m_linkLabel As System.Windows.Forms.LinkLabel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CUnhandledError))
        Me.m_background = New ZalreNo.Application.Controls.GradientPanel
        Me.m_icon = New System.Windows.Forms.PictureBox
        Me.m_error = New System.Windows.Forms.TextBox
        Me.m_linkLabel = New System.Windows.Forms.LinkLabel
        Me.m_static = New System.Windows.Forms.Label
        Me.m_end = New System.Windows.Forms.Button
        Me.m_background.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_background
        '
        Me.m_background.Controls.Add(Me.m_icon)
        Me.m_background.Controls.Add(Me.m_error)
        Me.m_background.Controls.Add(Me.m_linkLabel)
        Me.m_background.Controls.Add(Me.m_static)
        Me.m_background.Controls.Add(Me.m_end)
        Me.m_background.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_background.EndColor = System.Drawing.SystemColors.Window
        Me.m_background.Location = New System.Drawing.Point(0, 0)
        Me.m_background.Name = "m_background"
        Me.m_background.Size = New System.Drawing.Size(456, 291)
        Me.m_background.StartColor = System.Drawing.SystemColors.Control
        Me.m_background.Style = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.m_background.TabIndex = 0
        '
        'm_icon
        '
        Me.m_icon.BackColor = System.Drawing.Color.Transparent
        Me.m_icon.Image = CType(resources.GetObject("m_icon.Image"), System.Drawing.Image)
        Me.m_icon.Location = New System.Drawing.Point(8, 8)
        Me.m_icon.Name = "m_icon"
        Me.m_icon.Size = New System.Drawing.Size(32, 32)
        Me.m_icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.m_icon.TabIndex = 4
        Me.m_icon.TabStop = False
        '
        'm_error
        '
        Me.m_error.Location = New System.Drawing.Point(8, 48)
        Me.m_error.Multiline = True
        Me.m_error.Name = "m_error"
        Me.m_error.ReadOnly = True
        Me.m_error.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.m_error.Size = New System.Drawing.Size(440, 204)
        Me.m_error.TabIndex = 3
        Me.m_error.Text = ""
        '
        'm_linkLabel
        '
        Me.m_linkLabel.BackColor = System.Drawing.Color.Transparent
        Me.m_linkLabel.Location = New System.Drawing.Point(8, 264)
        Me.m_linkLabel.Name = "m_linkLabel"
        Me.m_linkLabel.Size = New System.Drawing.Size(220, 20)
        Me.m_linkLabel.TabIndex = 2
        Me.m_linkLabel.TabStop = True
        Me.m_linkLabel.Text = "Report this error to the Brinonex Group"
        '
        'm_static
        '
        Me.m_static.BackColor = System.Drawing.Color.Transparent
        Me.m_static.Location = New System.Drawing.Point(52, 16)
        Me.m_static.Name = "m_static"
        Me.m_static.Size = New System.Drawing.Size(328, 16)
        Me.m_static.TabIndex = 1
        Me.m_static.Text = "RONIN has encountered a fatal error and will be shut down."
        '
        'm_end
        '
        Me.m_end.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.m_end.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.m_end.Location = New System.Drawing.Point(372, 260)
        Me.m_end.Name = "m_end"
        Me.m_end.TabIndex = 0
        Me.m_end.Text = "End"
        '
        'CUnhandledError
        '
        Me.AcceptButton = Me.m_end
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(456, 291)
        Me.Controls.Add(Me.m_background)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CUnhandledError"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RONIN Application Error"
        Me.m_background.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
