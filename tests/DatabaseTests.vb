Imports System.ComponentModel
Imports System.IO
Imports Xunit
Imports ZalreNo.Application.Databases.Yugioh

''' <summary>
''' The Card Registry shipped with Ronin, loaded through CDatabase as CMain does.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test opens its own registry and filter
    ''' changes do not carry over.
    ''' </summary>
    Private ReadOnly m_db As CDatabase = OpenRegistry()

    Private Function Id(ByVal name As String) As Guid
        Return m_db.LookupCardID(name)
    End Function

    <Fact>
    Public Sub Batch_RebuildsOnceAtTheOutermostEnd_WithBothListsCurrent()
        Dim views As CDatabaseApplicationViews = m_db.ApplicationViews
        Dim raised As New List(Of String)
        AddHandler views.ListChanged, Sub(s, e) raised.Add("views")
        AddHandler views.Card.ListChanged, Sub(s, e) raised.Add("card " & views.Card.Count & " print " & views.Print.Count)
        AddHandler views.Print.ListChanged, Sub(s, e) raised.Add("print")

        ' Batches nest. The inner End with False holds back the rebuild, and only the outer End
        ' with True runs it.
        views.BeginBatchUpdate()
        m_db.Filters.Cards.Traps = False
        views.BeginBatchUpdate()
        m_db.Filters.Cards.Spells = False
        views.EndBatchUpdate(False)
        Assert.Empty(raised)
        ' Inside the batch the card view still holds all 21 cards and Hidden Snare is still
        ' visible.
        Assert.Equal(21, views.Card.Count)
        Assert.True(views.IsCardVisible(Id("Hidden Snare")))
        views.EndBatchUpdate(True)
        ' One rebuild raises card first, with the print view already current (12 cards, 13
        ' prints), then print, then the views as a whole.
        Assert.Equal(New String() {"card 12 print 13", "print", "views"}, raised.ToArray())
        Assert.False(views.IsCardVisible(Id("Hidden Snare")))

        ' Outside a batch a filter change rebuilds at once.
        raised.Clear()
        m_db.Filters.Cards.Traps = True
        ' Turning traps back on gives 15 cards and 16 prints, three cards and three prints more
        ' than with both off.
        Assert.Equal(New String() {"card 15 print 16", "print", "views"}, raised.ToArray())
    End Sub

    ''' <summary>
    ''' A view finds the rows it lists; a set filter that leaves select-all through Add or Remove
    ''' narrows the views as any filter change does.
    ''' </summary>
    <Fact>
    Public Sub Views_FindTheirRows_AndASetFilterLeavingSelectAll_Narrows()
        Dim views As CDatabaseApplicationViews = m_db.ApplicationViews
        Dim sets As CSeriesCodeFilters = m_db.Filters.SeriesCodes
        Dim row As Object = views.Card(3)
        Assert.True(views.Card.Contains(row))
        Assert.Equal(3, views.Card.IndexOf(row))

        ' Add and Remove each take the filter out of select-all. The counts show the views
        ' narrowing each time and returning to all 22 prints on SelectAll.
        sets.SetRange(New String() {"EMB"})
        sets.SelectAll()
        sets.Add("EMB")
        Assert.Equal(7, views.Print.Count)
        sets.SelectAll()
        Assert.Equal(22, views.Print.Count)
        sets.Remove("TDR")
        Assert.Equal(7, views.Print.Count)
    End Sub

    <Fact>
    Public Sub AnUnknownCard_HasNoIdAndNoDisplayInfo()
        Assert.Equal(Guid.Empty, m_db.LookupCardID("No Such Card"))
        Assert.Null(m_db.GetCardDisplayInfo(Guid.NewGuid()))
    End Sub

    <Theory>
    <InlineData(Nothing)>
    <InlineData("not a registry, just text")>
    <InlineData("<?xml version=""1.0""?><CardRegistry><CARD><cardid>x</cardid></CARD></CardRegistry>")>
    Public Sub Open_RefusesAMissingOrInvalidFile(ByVal content As String)
        Dim file As String = Path.Combine(Path.GetTempPath(), "ronin-db-" & Guid.NewGuid().ToString("N") & ".edb")
        If content IsNot Nothing Then IO.File.WriteAllText(file, content)
        Try
            ' Each bad input, including no file at all, must make Open throw.
            Assert.ThrowsAny(Of Exception)(Sub() Call New CDatabase(file).Open(False))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
