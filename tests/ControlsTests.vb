Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Xunit
Imports ZalreNo.Application.Controls

Public Class ControlsTests

    <Fact>
    Public Sub AutoComplete_OffersConvertedItems_AndFollowsListChanges()
        Dim list As New BindingList(Of Integer)()
        For i As Integer = 1 To 70
            list.Add(i)
        Next
        Dim box As New TextBox()
        Dim completer As New AutoComplete(box, list, Function(o) "card" & CStr(o))
        completer.AutoSuggest = True
        completer.AutoAppend = True
        Assert.Equal(AutoCompleteMode.SuggestAppend, box.AutoCompleteMode)
        Assert.Equal(AutoCompleteSource.CustomSource, box.AutoCompleteSource)
        Assert.Equal(70, box.AutoCompleteCustomSource.Count)
        Assert.Equal("card70", box.AutoCompleteCustomSource(69))

        list.RemoveAt(0)
        list.Add(71)
        Assert.Equal(70, box.AutoCompleteCustomSource.Count)
        Assert.Equal("card2", box.AutoCompleteCustomSource(0))
        Assert.Equal("card71", box.AutoCompleteCustomSource(69))

        completer.AutoAppend = False
        Assert.Equal(AutoCompleteMode.Suggest, box.AutoCompleteMode)
    End Sub

    <Theory>
    <InlineData("ZalreNo.Application.Controls.BindingListConverter")>
    <InlineData("ZalreNo.Application.Controls.EnumConverter")>
    Public Sub Converters_NextFillsAndReportsEndOfList(typeName As String)
        Dim conv As ObjectToString = Function(o) CStr(o).ToUpper()
        Dim en As UCOMIEnumString = CType(Activator.CreateInstance(GetType(AutoComplete).Assembly.GetType(typeName),
            New BindingList(Of String)({"a", "b", "c"}), conv), UCOMIEnumString)
        Dim items(1) As String
        Dim fetched As Integer

        Assert.Equal(0, en.Next(2, items, fetched))
        Assert.Equal(2, fetched)
        Assert.Equal(New String() {"A", "B"}, items)
        Assert.Equal(1, en.Next(2, items, fetched))
        Assert.Equal(1, fetched)
        Assert.Equal("C", items(0))
        Assert.Equal(1, en.Next(2, items, fetched))
        Assert.Equal(0, fetched)
    End Sub

    <Fact>
    Public Sub TextBlock_PreferredHeight_GrowsWithMultilineText()
        Dim block As New TextBlock()
        block.Multiline = True
        block.TextPadding.All = 1
        block.Width = 120
        block.Text = "Copperwing Drake"
        Dim oneLine As Integer = block.PreferredHeight
        Assert.True(oneLine >= block.Font.Height)

        block.Text = String.Join(" ", Enumerable.Repeat("Copperwing Drake", 10))
        Assert.True(block.PreferredHeight > 3 * oneLine)

        ' A single-line block keeps one line whatever the text.
        block.Multiline = False
        block.Width = 121
        Assert.Equal(oneLine, block.PreferredHeight)
    End Sub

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
        Assert.Equal(New String() {"expand", "collapse"}, log.ToArray())
        Assert.True(caption.Collapsed)
    End Sub

    Private Class ClickableCaption
        Inherits TaskPaneCaption

        Public Sub ClickAt(x As Integer, y As Integer)
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
    End Class

End Class
