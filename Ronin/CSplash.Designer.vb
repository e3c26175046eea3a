Partial Class CSplash
    Inherits ZalreNo.Application.Controls.SplashScreenForm

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.m_message = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'm_message
        '
        Me.m_message.BackColor = System.Drawing.Color.Transparent
        Me.m_message.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_message.ForeColor = System.Drawing.Color.Black
        Me.m_message.Location = New System.Drawing.Point(352, 412)
        Me.m_message.Name = "m_message"
        Me.m_message.Size = New System.Drawing.Size(216, 16)
        Me.m_message.TabIndex = 9
        Me.m_message.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CSplash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(612, 472)
        Me.ControlBox = False
        Me.Controls.Add(Me.m_message)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CSplash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.StatusMessageLabel = Me.m_message
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_message As System.Windows.Forms.Label

End Class
