''' <summary>
''' Rename dialog: the constructor keeps the current folder name, load puts it into the prompt and
''' pre-selects it in the text box for overtyping, and the caller reads FolderName after the dialog
''' closes.
''' </summary>
Public Class CFavRenameFolder
    Public Sub New(ByVal oldName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_oldName = oldName
    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal args As System.EventArgs) Handles MyBase.Load
        Me.m_static1.Text = "Enter the new name for the " + m_oldName + " folder:"
        Me.m_folderName.Text = m_oldName
        Me.m_folderName.SelectAll()
        Me.m_folderName.Focus()
    End Sub

    Private Sub OnFolderNameChanged(ByVal sender As Object, ByVal args As System.EventArgs) Handles m_folderName.TextChanged
        ' OK stays disabled while the box is empty, so OK cannot be pressed with a blank name.
        Me.m_ok.Enabled = Me.m_folderName.Text.Length > 0
    End Sub

    Public ReadOnly Property FolderName() As String
        Get
            Return Me.m_folderName.Text
        End Get
    End Property

#Region " Private "
    Private m_oldName As String
#End Region

End Class
