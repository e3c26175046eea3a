Partial Class CSetWorkspace

    Friend WithEvents m_cardList As ZalreNo.Application.Controls.ListViewEx
    Friend WithEvents m_cardListPanel As ZalreNo.Application.Controls.TaskPanePanel
    Friend WithEvents m_listColCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_listColName As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_listColStats As System.Windows.Forms.ColumnHeader

    Friend WithEvents m_lowerPanel As System.Windows.Forms.Panel
    Friend WithEvents m_name As ZalreNo.Application.Controls.TextBlock
    Friend WithEvents m_stats As ZalreNo.Application.Controls.TextBlock
    Friend WithEvents m_printBox As System.Windows.Forms.PictureBox
    Friend WithEvents m_listColPrint As System.Windows.Forms.ColumnHeader

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub 'Dispose


#Region " Windows Form Designer generated code "

    '' Required method for Designer support - do not modify
    '' the contents of this method with the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CSetWorkspace))
        Me.m_name = New ZalreNo.Application.Controls.TextBlock()
        Me.m_stats = New ZalreNo.Application.Controls.TextBlock()
        Me.m_cardListPanel = New ZalreNo.Application.Controls.TaskPanePanel()
        Me.m_cardList = New ZalreNo.Application.Controls.ListViewEx()
        Me.m_listColCode = New System.Windows.Forms.ColumnHeader()
        Me.m_listColName = New System.Windows.Forms.ColumnHeader()
        Me.m_listColStats = New System.Windows.Forms.ColumnHeader()
        Me.m_listColPrint = New System.Windows.Forms.ColumnHeader()
        Me.m_lowerPanel = New System.Windows.Forms.Panel()
        Me.m_printBox = New System.Windows.Forms.PictureBox()
        Me.m_cardListPanel.SuspendLayout()
        Me.m_lowerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_name
        '
        Me.m_name.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_name.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_name.Location = New System.Drawing.Point(0, 0)
        Me.m_name.Multiline = False
        Me.m_name.Name = "m_name"
        Me.m_name.Size = New System.Drawing.Size(496, 18)
        Me.m_name.TabIndex = 1
        '
        'm_stats
        '
        Me.m_stats.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_stats.DockPadding.All = 1
        Me.m_stats.Location = New System.Drawing.Point(0, 18)
        Me.m_stats.Multiline = False
        Me.m_stats.Name = "m_stats"
        Me.m_stats.Size = New System.Drawing.Size(496, 20)
        Me.m_stats.TabIndex = 8
        '
        'm_cardListPanel
        '
        Me.m_cardListPanel.AutoScroll = True
        Me.m_cardListPanel.BackColor = System.Drawing.SystemColors.Window
        Me.m_cardListPanel.Caption = Nothing
        Me.m_cardListPanel.Controls.Add(Me.m_cardList)
        Me.m_cardListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_cardListPanel.DockPadding.All = 4
        Me.m_cardListPanel.Location = New System.Drawing.Point(0, 38)
        Me.m_cardListPanel.Name = "m_cardListPanel"
        Me.m_cardListPanel.Size = New System.Drawing.Size(496, 352)
        Me.m_cardListPanel.TabIndex = 9
        '
        'm_cardList
        '
        Me.m_cardList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.m_cardList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.m_listColCode, Me.m_listColName, Me.m_listColStats, Me.m_listColPrint})
        Me.m_cardList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_cardList.FullRowSelect = True
        Me.m_cardList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.m_cardList.Location = New System.Drawing.Point(4, 4)
        Me.m_cardList.MultiSelect = False
        Me.m_cardList.Name = "m_cardList"
        Me.m_cardList.Size = New System.Drawing.Size(488, 344)
        Me.m_cardList.TabIndex = 0
        Me.m_cardList.View = System.Windows.Forms.View.Details
        '
        'm_listColCode
        '
        Me.m_listColCode.Text = ""
        Me.m_listColCode.Width = 10
        '
        'm_listColName
        '
        Me.m_listColName.Text = ""
        Me.m_listColName.Width = 10
        '
        'm_listColStats
        '
        Me.m_listColStats.Text = ""
        Me.m_listColStats.Width = 10
        '
        'm_listColPrint
        '
        Me.m_listColPrint.Text = ""
        Me.m_listColPrint.Width = 10
        '
        'm_lowerPanel
        '
        Me.m_lowerPanel.BackColor = System.Drawing.Color.Transparent
        Me.m_lowerPanel.Controls.Add(Me.m_printBox)
        Me.m_lowerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.m_lowerPanel.Location = New System.Drawing.Point(0, 390)
        Me.m_lowerPanel.Name = "m_lowerPanel"
        Me.m_lowerPanel.Size = New System.Drawing.Size(496, 18)
        Me.m_lowerPanel.TabIndex = 10
        '
        'm_printBox
        '
        Me.m_printBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.m_printBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.m_printBox.Image = CType(resources.GetObject("m_printBox.Image"), System.Drawing.Image)
        Me.m_printBox.Location = New System.Drawing.Point(476, 0)
        Me.m_printBox.Name = "m_printBox"
        Me.m_printBox.Size = New System.Drawing.Size(20, 18)
        Me.m_printBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.m_printBox.TabIndex = 3
        Me.m_printBox.TabStop = False
        '
        'CSetWorkspace
        '
        Me.Controls.Add(Me.m_cardListPanel)
        Me.Controls.Add(Me.m_stats)
        Me.Controls.Add(Me.m_name)
        Me.Controls.Add(Me.m_lowerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CSetWorkspace"
        Me.Size = New System.Drawing.Size(496, 408)
        Me.m_cardListPanel.ResumeLayout(False)
        Me.m_lowerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
