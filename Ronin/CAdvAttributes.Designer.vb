Partial Class CAdvAttributes
    Inherits ZalreNo.Application.Controls.TransparentUserControl

    '=== Controls ===
    Friend WithEvents m_listView As System.Windows.Forms.ListView
    Friend WithEvents m_static As System.Windows.Forms.Label
    Friend WithEvents m_attrHeader As System.Windows.Forms.ColumnHeader

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.m_listView = New System.Windows.Forms.ListView
        Me.m_attrHeader = New System.Windows.Forms.ColumnHeader
        Me.m_static = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'm_listView
        '
        Me.m_listView.CheckBoxes = True
        Me.m_listView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.m_attrHeader})
        Me.m_listView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_listView.FullRowSelect = True
        Me.m_listView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.m_listView.Location = New System.Drawing.Point(0, 16)
        Me.m_listView.MultiSelect = False
        Me.m_listView.Name = "m_listView"
        Me.m_listView.Size = New System.Drawing.Size(332, 152)
        Me.m_listView.TabIndex = 0
        Me.m_listView.View = System.Windows.Forms.View.Details
        '
        'm_attrHeader
        '
        Me.m_attrHeader.Text = "attr"
        Me.m_attrHeader.Width = 30
        '
        'm_static
        '
        Me.m_static.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_static.Location = New System.Drawing.Point(0, 0)
        Me.m_static.Name = "m_static"
        Me.m_static.Size = New System.Drawing.Size(332, 16)
        Me.m_static.TabIndex = 1
        Me.m_static.Text = "Attributes"
        '
        'CAdvAttributes
        '
        Me.Controls.Add(Me.m_listView)
        Me.Controls.Add(Me.m_static)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CAdvAttributes"
        Me.Size = New System.Drawing.Size(332, 168)
        Me.ResumeLayout(False)

    End Sub

End Class
