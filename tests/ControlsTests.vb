Imports System.Windows.Forms
Imports Xunit
Imports ZalreNo.Application.Controls

Public Class ControlsTests

    <Fact>
    Public Sub TaskPaneCaption_RaisesExpandAndCollapse_OncePerChange()
        Dim caption As New ClickableCaption()
        Dim log As New List(Of String)
        AddHandler caption.OnExpand, Sub() log.Add("expand")
        AddHandler caption.OnCollapse, Sub() log.Add("collapse")
        caption.Size = New Size(116, 28)

        caption.Collapse()
        caption.ClickAt(10, 12)
        caption.ClickAt(100, 12)
        caption.Expand()
        caption.ClickAt(100, 12)
        caption.Collapse()
        ' Six calls and clicks raise only two events, and the caption ends collapsed.
        Assert.Equal(New String() {"expand", "collapse"}, log.ToArray())
        Assert.True(caption.Collapsed)
    End Sub

    Private Class ClickableCaption
        Inherits TaskPaneCaption

        ''' <summary>
        ''' ClickAt calls the protected OnMouseUp as a left click at that point inside the 116-by-28
        ''' caption.
        ''' </summary>
        Public Sub ClickAt(x As Integer, y As Integer)
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
    End Class

End Class
