' Builds a favorites folder node from the global favorites list and fills it with card nodes.
' Cards are looked up in the given database, sorted by name in the requested direction, and grayed
' out when the database's views hide them. Default folders get their own icons. The write-only
' Open property switches between open and closed icons.
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms

Imports ZalreNo.Application.Constants.Yugioh
Imports ZalreNo.Application.Databases
Imports ZalreNo.Application.Databases.Yugioh
Imports brinonex.datafile.favorites.yugioh

Public Class CFavFolderNode
    Inherits TreeNode

#Region " Constants "

    Private Const COLUMN_NAME As String = "name"

#End Region

    ''' <summary>
    ''' Both flags start false, so a new node shows the closed icon.
    ''' </summary>
    Private m_default As Boolean = False
    Private m_open As Boolean = False

    Public Sub New(ByVal name As String, _
                   ByVal dbs As CDatabase, _
                   ByVal sortOrder As ListSortDirection)

        Dim folder As CFavoritesFolder = CGlobals.Favorites(name)
        Dim items As New ArrayList
        Dim folderImage As Integer

        ' If no favorites folder has this name, the node is left with no text, no icon and no
        ' children.
        If IsNothing(folder) Then Exit Sub

        m_default = folder.Default

        If m_default Then
            folderImage = FavoritesImages.ClosedFolderDefault
        Else
            folderImage = FavoritesImages.ClosedFolder
        End If
        ImageIndex = folderImage
        SelectedImageIndex = folderImage
        Text = name
        ' A favorite whose ID the database cannot resolve is skipped rather than shown.
        For Each Id As Guid In folder

            Dim disp As CCardDisplayInfo = dbs.GetCardDisplayInfo(Id)

            If Not IsNothing(disp) Then

                Dim node As New CFavCardNode(disp, name)

                ' Hidden cards stay in the list but are grayed out through CFavCardNode.Enabled.
                node.Enabled = dbs.ApplicationViews.IsCardVisible(Id)
                items.Add(node)

            End If

        Next
        ' Sorting happens in a list before AddRange, so the nodes enter the tree once and already
        ' in order.
        items.Sort(New TreeNodeComparer(sortOrder))
        Nodes.AddRange(CType(items.ToArray(GetType(TreeNode)), TreeNode()))

    End Sub

    Public ReadOnly Property [Default]() As Boolean
        Get
            Return m_default
        End Get
    End Property

    Public WriteOnly Property Open() As Boolean
        Set(ByVal value As Boolean)
            ' Only a real change updates the icons. Because m_open starts false, setting Open to
            ' false on a new node does nothing.
            If value <> m_open Then
                m_open = value
                Dim folderImage As Integer
                If m_open Then
                    If Not m_default Then
                        folderImage = FavoritesImages.OpenFolder
                    Else
                        folderImage = FavoritesImages.OpenFolderDefault
                    End If
                Else
                    If Not m_default Then
                        folderImage = FavoritesImages.ClosedFolder
                    Else
                        folderImage = FavoritesImages.ClosedFolderDefault
                    End If
                End If
                ImageIndex = folderImage
                SelectedImageIndex = folderImage
            End If
        End Set
    End Property

#Region " Local Class TreeNodeComparer "

    Private Class TreeNodeComparer
        Implements IComparer

        Private m_sort As ListSortDirection

        Public Sub New(ByVal dir As ListSortDirection)
            m_sort = dir
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IComparer.Compare

            Dim left As TreeNode = CType(x, TreeNode)
            Dim right As TreeNode = CType(y, TreeNode)
            ' The comparison ignores case, so "apple" and "Apple" compare equal; descending order
            ' just negates the result.
            Dim val As Integer = [String].Compare(left.Text, right.Text, True)

            If m_sort = ListSortDirection.Descending Then
                Return -val
            Else
                Return val
            End If

        End Function

    End Class

#End Region

End Class
