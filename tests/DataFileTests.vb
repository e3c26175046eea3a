Imports System.IO
Imports Xunit
Imports brinonex.datafile.favorites.yugioh
Imports brinonex.datafile.rulings.yugioh

Public Class DataFileTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own temp folder. The
    ''' constructor creates it, and Dispose deletes it with its contents.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "ronin-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_dir, True)
    End Sub

    <Fact>
    Public Sub FavoritesFile_NotADataFile_IsRecreated()
        Dim file As String = Path.Combine(m_dir, "favorites.ydf")
        ' Text that is not a data file does not make Open throw. The result holds one folder, My
        ' Favorites.
        IO.File.WriteAllText(file, "this is not a data file, just some text that is long enough")

        Dim favs As CFavorites = CFavoritesFile.Open(file)
        Assert.Equal(1, favs.Count)
        Assert.Equal("My Favorites", favs.Default)
        favs.Dispose()
    End Sub

    <Fact>
    Public Sub FavoritesFile_AFolderRemovedUnderAnotherCase_IsGoneFromTheFile()
        Dim file As String = Path.Combine(m_dir, "favorites.ydf")
        Dim favs As CFavorites = CFavoritesFile.Open(file, True)
        favs.Add("Decks")
        ' Removing under another case removes the folder. Dispose writes the file, since the
        ' reopened file no longer has it.
        favs.Remove("decks")
        favs.Dispose()

        favs = CFavoritesFile.Open(file)
        Assert.False(favs.Contains("Decks"))
        favs.Dispose()
    End Sub

    <Fact>
    Public Sub Rulings_StoredReadBackAndCleared()
        Dim file As String = Path.Combine(m_dir, "rulings.dat")
        Dim card As Guid = Guid.NewGuid()
        Dim rulings As CRulings = CRulingsFile.Open(file, True)
        Assert.True(rulings.Empty)

        rulings.Timestamp = DateTime.Now
        ' The second ruling holds a comma, an apostrophe and quotes, all of which must survive the
        ' write and read.
        rulings.SetRulings(card, New ArrayList(New String() {"First ruling.", "Second ruling, it's ""quoted""."}))
        rulings.SetRulings(Guid.NewGuid(), New ArrayList(New String() {"Other card."}))
        rulings.Dispose()

        rulings = CRulingsFile.Open(file)
        Assert.False(rulings.Empty)
        Assert.False(rulings.Expired)
        Assert.Equal(New Object() {"First ruling.", "Second ruling, it's ""quoted""."}, rulings(card).ToArray())
        ' An unknown card gives an empty list, not Nothing.
        Assert.Empty(rulings(Guid.NewGuid()))

        rulings.Clear()
        Assert.True(rulings.Empty)
        rulings.Dispose()
    End Sub

    <Fact>
    Public Sub Rulings_ExpiredOrTamperedFile_IsPurgedAndRaisesItsEvent()
        Dim card As Guid = Guid.NewGuid()
        Dim rulings As CRulings = CRulingsFile.Open(Path.Combine(m_dir, "rulings.dat"), True)
        Dim expired As Integer = 0, tampered As Integer = 0
        AddHandler rulings.RulingsExpired, Sub() expired += 1
        AddHandler rulings.TimeTampered, Sub() tampered += 1

        rulings.Timestamp = DateTime.Now.AddDays(-6)
        rulings.SetRulings(card, New ArrayList(New String() {"Old ruling."}))
        ' Expiry is five days after the timestamp, so a timestamp six days back is already
        ' expired. The rulings just stored are purged, and RulingsExpired fires once.
        Assert.Equal(rulings.Timestamp.AddDays(5), rulings.Expires)
        Assert.True(rulings.Expired)
        Assert.Empty(rulings(card))
        Assert.True(rulings.Empty)
        Assert.Equal(1, expired)

        ' A timestamp seven hours ahead is not expired but counts as tampering: the rulings are
        ' purged and TimeTampered fires.
        rulings.Timestamp = DateTime.Now.AddHours(7)
        rulings.SetRulings(card, New ArrayList(New String() {"Future ruling."}))
        Assert.False(rulings.Expired)
        Assert.Empty(rulings(card))
        Assert.True(rulings.Empty)
        Assert.Equal(1, tampered)
        rulings.Dispose()
    End Sub
End Class
