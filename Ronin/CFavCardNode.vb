' Provides the favorites tree's card node, which keeps a card's ID, display name and owning folder
' name, and shows a color-specific icon. Setting Enabled false grays the node; setting it back
' restores the icon chosen at construction.
Imports System.Drawing
Imports System.Windows.Forms

Imports ZalreNo.Application.Constants.Yugioh
Imports ZalreNo.Application.Databases.Yugioh

''' <summary>
''' The folder name is kept as given and is never updated if the folder is renamed later.
''' </summary>
Public Class CFavCardNode
    Inherits TreeNode

    Private m_parent As String
    Private m_imageIndex As Integer
    Private m_enabled As Boolean = True

    Friend Sub New(ByVal dispInfo As CCardDisplayInfo, ByVal parentFolder As String)

        ' The icon index is the base card image plus the card's color code, so each color code
        ' gets its own image.
        m_imageIndex = FavoritesImages.BaseCardValue + CInt(dispInfo.ColorCode)
        m_parent = parentFolder

        ImageIndex = m_imageIndex
        SelectedImageIndex = m_imageIndex
        Text = dispInfo.Name
        Tag = dispInfo.CardID

    End Sub

    ''' <summary>
    ''' Unboxes the ID that the constructor stored in Tag.
    ''' </summary>
    Public ReadOnly Property CardID() As Guid
        Get
            Return CType(Tag, Guid)
        End Get
    End Property

    Public Property Enabled() As Boolean
        Get
            Return m_enabled
        End Get
        Set(ByVal value As Boolean)
            ' Nothing changes when the value is the same, so repeated sets are cheap.
            If value <> m_enabled Then
                m_enabled = value
                If m_enabled Then
                    ImageIndex = m_imageIndex
                    SelectedImageIndex = m_imageIndex
                    ForeColor = SystemColors.ControlText
                Else
                    ImageIndex = FavoritesImages.GrayCard
                    SelectedImageIndex = FavoritesImages.GrayCard
                    ForeColor = SystemColors.GrayText
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property ParentFolder() As String
        Get
            Return m_parent
        End Get
    End Property

End Class
