''' <summary>
''' Dialog that asks for a new favorites folder name and enables its OK button only while the name
''' box holds at least one character.
''' </summary>
Public Class CFavNewFolder

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Properties "

    Public ReadOnly Property FolderName() As String
        Get
            Return m_folderName.Text
        End Get
    End Property

#End Region

#Region " Control Event Handlers "

    Private Sub OnFolderNameChanged(ByVal sender As Object, ByVal args As System.EventArgs) _
                Handles m_folderName.TextChanged

        m_ok.Enabled = (m_folderName.Text.Length > 0)
    End Sub

#End Region

End Class
